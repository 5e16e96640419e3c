''' <summary>
''' Example host: starts a stand-in Word, Excel or PowerPoint (first argument), loads the add-in
''' into it, prints the Standard bar's captions, clicks the button with the caption given as the
''' second argument (if any), shuts the add-in down and prints the captions again.
''' Usage: mono AddinHost.exe Word|Excel|PowerPoint ["Lao Sorting"]
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Dim app As Object
        Select Case If(args.Length > 0, args(0).ToLowerInvariant(), "")
            Case "word" : app = New Microsoft.Office.Interop.Word.ApplicationClass
            Case "excel" : app = New Microsoft.Office.Interop.Excel.Application
            Case "powerpoint" : app = New Microsoft.Office.Interop.PowerPoint.Application
            Case Else
                Console.WriteLine("Usage: AddinHost.exe Word|Excel|PowerPoint [caption of the button to click]")
                Return 1
        End Select
        Dim bar As Microsoft.Office.Core.CommandBar = app.CommandBars("Standard")

        Dim addIn As New KhmerConversion.Connect
        Dim custom As Array = New Object() {}
        addIn.OnConnection(app, Extensibility.ext_ConnectMode.ext_cm_Startup, addIn, custom)
        addIn.OnStartupComplete(custom)
        PrintBar(bar)

        If args.Length > 1 Then
            For i As Integer = 1 To bar.Controls.Count
                If bar.Controls(i).Caption = args(1) Then
                    Console.WriteLine("Click: " & args(1))
                    CType(bar.Controls(i), Microsoft.Office.Core.CommandBarButton).Execute()
                    Exit For
                End If
            Next
        End If

        addIn.OnBeginShutdown(custom)
        addIn.OnDisconnection(Extensibility.ext_DisconnectMode.ext_dm_HostShutdown, custom)
        PrintBar(bar)
        Return 0
    End Function

    ''' <summary>Prints the captions on the bar, in order.</summary>
    Private Sub PrintBar(ByVal bar As Microsoft.Office.Core.CommandBar)
        Dim captions As New List(Of String)
        For i As Integer = 1 To bar.Controls.Count
            captions.Add(bar.Controls(i).Caption)
        Next
        Console.WriteLine("Standard: " & String.Join(", ", captions))
    End Sub

End Module
