''' <summary>
''' Holds a browser's name and executable path as two string properties.
''' </summary>
Public Class Browser
    Public Property Name As String
    Public Property Exe As String
End Class
