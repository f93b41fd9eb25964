' Stand-in for Syncfusion Essential JS 1 for Web Forms (see Grid.vb): what a Grid hands its
' server events.
Public Class GridEventArgs
    Inherits EventArgs

    ''' <summary>"endAdd", "endEdit" or "endDelete".</summary>
    Public Property EventType As String
    ''' <summary>A Dictionary(Of String, Object) whose "data" is the posted record.</summary>
    Public Property Arguments As Object
End Class
