' Holds one device entry: the constructor stores a name, index, driver type, handle id and RChan
' value, and read-only accessor functions return them. No member changes the fields afterwards,
' and ToString returns only the name, so controls that list objects by ToString show that name.
Imports System.Windows.Forms
Public Class DeviceInfo
    Dim m_Name As String
    Dim m_Index As Integer
    Dim m_DriverType As DriverType
    Dim m_HandleId As Integer
    Dim m_RChan As Integer

    ''' <summary>
    ''' When omitted, the driver type defaults to WASAPI, and the handle id and RChan default to 0.
    ''' </summary>
    Sub New(ByVal new_name As String, ByVal new_index As Integer, Optional driver_type As DriverType = GaltaVia.DriverType.WASAPI, Optional handle_id As Integer = 0, Optional r_chan As Integer = 0)
        m_Name = new_name
        m_Index = new_index
        m_DriverType = driver_type
        m_HandleId = handle_id
        m_RChan = r_chan
    End Sub
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
    Public Function Index() As Integer
        Return m_Index
    End Function
    Public Function DriverType() As DriverType
        Return m_DriverType
    End Function
    Public Function HandleId() As Integer
        Return m_HandleId
    End Function
    Public Function RChan() As Integer
        Return m_RChan
    End Function
End Class
