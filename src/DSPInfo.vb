''' <summary>
''' Holds a type, display name and file path given to the constructor. ToString returns the name, so
''' lists show the name, while Filename and Type return the other two values unchanged.
''' </summary>
Public Class DSPInfo

    Private m_Type As String
    Private m_Name As String
    Private m_File As String

    Public Sub New(new_type As String, new_name As String, new_file As String)

        m_Type = new_type
        m_Name = new_name
        m_File = new_file

    End Sub

    ' Return a string for the ToString method.
    Public Overrides Function ToString() As String
        Return m_Name
    End Function

    Public Function Filename() As String
        Return m_File
    End Function

    Public Function Type() As String
        Return m_Type
    End Function

End Class
