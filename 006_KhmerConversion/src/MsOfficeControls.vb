''' <summary>
''' Puts buttons on, and takes them off, a toolbar of the host passed to New: Word's, Excel's or
''' PowerPoint's application alike, as each holds its CommandBars.
''' </summary>
Public Class MsOfficeControls

    Private ReadOnly Bars As Microsoft.Office.Core.CommandBars

    Public Sub New(ByVal application As Object)
        Bars = application.CommandBars
    End Sub

    ''' <summary>
    ''' Deletes every button with this caption from the toolbar.
    ''' </summary>
    Public Sub DelButton(ByVal barName As String, ByVal caption As String)
        Dim Controls As Microsoft.Office.Core.CommandBarControls = Bars(barName).Controls
        For i As Integer = Controls.Count To 1 Step -1
            If Controls(i).Caption = caption Then Controls(i).Delete()
        Next
    End Sub

    ''' <summary>
    ''' Adds a button with this caption and action at the end of the toolbar, tagged with its caption.
    ''' </summary>
    Public Function AddButtonInToolBar(ByVal barName As String, ByVal caption As String, ByVal onAction As String) As Microsoft.Office.Core.CommandBarButton
        Dim Button As Microsoft.Office.Core.CommandBarButton = Bars(barName).Controls.Add()
        Button.Caption = caption
        Button.OnAction = onAction
        Button.Tag = caption
        Return Button
    End Function

End Class
