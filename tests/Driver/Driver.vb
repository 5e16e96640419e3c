' Test helper: starts a tool's own entry point, then plays the user's part on the first form it
' shows. Usage: Driver.exe Tool.exe [Control.Property=value | field.Member.Method() | !Handler | close] ...
' Each message box is printed as "MSG: text" and closed with OK.
Imports System.Reflection

Module Driver

    Private steps As String()
    Private started As Boolean
    Private mainForm As Form
    Private WithEvents ticker As New Timer With {.Interval = 200}

    Sub Main(ByVal args As String())
        Dim tool As Assembly = Assembly.LoadFrom(args(0))
        steps = args.Skip(1).ToArray()
        ticker.Start()
        Dim entry As MethodInfo = tool.EntryPoint
        entry.Invoke(Nothing, If(entry.GetParameters().Length = 0, Nothing, New Object() {New String() {}}))
    End Sub

    Private Sub OnTick(ByVal sender As Object, ByVal e As EventArgs) Handles ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If f.GetType().Name = "MessageBoxForm" Then
                Console.WriteLine("MSG: " & String.Join(" ", f.Controls.Cast(Of Control)().Select(Function(c) c.Text)).Trim() & " " & MessageText(f))
                Console.Out.Flush()
                f.DialogResult = DialogResult.OK
                f.Close()
            End If
        Next
        If started OrElse Application.OpenForms.Count = 0 Then Return
        mainForm = Application.OpenForms(0)
        If Not mainForm.Visible Then Return
        ' Mono shows the form while its Load runs; wait until Load is over (Shown raised).
        If Not CBool(GetType(Form).GetField("shown_raised", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(mainForm)) Then Return
        started = True
        ' Run after this tick returns, so that the timer goes on closing message boxes meanwhile.
        mainForm.BeginInvoke(New MethodInvoker(AddressOf RunSteps))
    End Sub

    Private Sub RunSteps()
        For Each s As String In steps
            If s = "close" Then
                mainForm.Close()
            ElseIf s.StartsWith("!") Then
                mainForm.GetType().GetMethod(s.Substring(1), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic).Invoke(mainForm, New Object() {mainForm, EventArgs.Empty})
            ElseIf s.EndsWith("()") Then
                Dim path As String = s.Substring(0, s.Length - 2)
                Dim target As Object = Resolve(path.Substring(0, path.LastIndexOf("."c)))
                target.GetType().GetMethod(path.Substring(path.LastIndexOf("."c) + 1), Type.EmptyTypes).Invoke(target, Nothing)
            Else
                Dim path As String = s.Substring(0, s.IndexOf("="c))
                Dim target As Object = Resolve(path.Substring(0, path.LastIndexOf("."c)))
                Dim p As PropertyInfo = target.GetType().GetProperty(path.Substring(path.LastIndexOf("."c) + 1))
                p.SetValue(target, Convert.ChangeType(s.Substring(s.IndexOf("="c) + 1), p.PropertyType), Nothing)
            End If
        Next
    End Sub

    ''' <summary>A control of the main form by name, or a field of the form, then the members named after dots.</summary>
    Private Function Resolve(ByVal path As String) As Object
        Dim names As String() = path.Split("."c)
        Dim found As Control() = mainForm.Controls.Find(names(0), True)
        Dim target As Object = If(found.Length > 0, found(0), Nothing)
        For i As Integer = If(target Is Nothing, 0, 1) To names.Length - 1
            Dim t As Object = If(target, mainForm)
            Dim f As FieldInfo = t.GetType().GetField(names(i), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic)
            target = If(f IsNot Nothing, f.GetValue(t), t.GetType().GetProperty(names(i)).GetValue(t, Nothing))
        Next
        Return target
    End Function

    ''' <summary>The text that Mono's message box form draws itself (a private field).</summary>
    Private Function MessageText(ByVal f As Form) As String
        Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)
        Return If(fld Is Nothing, "", CStr(fld.GetValue(f)))
    End Function

End Module
