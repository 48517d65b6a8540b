''' <summary>
''' Plain data holder with two flags, two integers and a string field, and no behavior of its own.
''' </summary>
Public Class AudioLevels

    Public SetLevels As Boolean

    Public GetLevels As Boolean

    Public Value As Integer

    Public Multistation As Integer

    Public PC As String = ""


End Class
