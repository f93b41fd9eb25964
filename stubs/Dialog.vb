' Stand-in for the Dialog of Syncfusion Essential JS 1 for Web Forms, a commercial library that
' the package registry does not serve. The page declares dialogs but opens none, so this renders
' an empty element.
Public Class Dialog
    Inherits WebControl

    Public Sub New()
        MyBase.New(HtmlTextWriterTag.Div)
    End Sub
End Class
