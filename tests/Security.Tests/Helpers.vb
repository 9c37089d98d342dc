Imports System.Reflection

' Every test opens forms and answers dialogs, which must not meet another test's.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Users and groups made on the directory server (stubs/samba-dc.sh) with ldap-utils, and a
''' user's actions on the forms: events raised as Windows Forms raises them, and answers to dialogs.
''' </summary>
Public Module Helpers

    Public ReadOnly Domain As String = Environment.GetEnvironmentVariable("AD_DOMAIN")
    Public ReadOnly Users As String = "CN=Users," & "DC=" & Domain.Replace(".", ",DC=")

    Private Function Ldap(ByVal tool As String, ByVal args As String, ByVal input As String) As String
        Dim info As New ProcessStartInfo(tool, "-x -H ldap://" & Environment.GetEnvironmentVariable("AD_SERVER") &
            " -D " & Environment.GetEnvironmentVariable("AD_USER") & "@" & Domain & " -w " & Environment.GetEnvironmentVariable("AD_PASSWORD") & " " & args) With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using p As Process = Process.Start(info)
            p.StandardInput.Write(input)
            p.StandardInput.Close()
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>A new user, disabled as the directory makes it without a password, in the given groups.</summary>
    Public Function NewUser(ByVal description As String, ParamArray groups() As String) As String
        Dim name As String = Add("u", "user", description)
        For Each g As String In groups
            Ldap("ldapmodify", "", $"dn: CN={g},{Users}{vbLf}changetype: modify{vbLf}add: member{vbLf}member: CN={name},{Users}{vbLf}")
        Next
        Return name
    End Function

    Public Function NewGroup(Optional ByVal description As String = "") As String
        Return Add("G", "group", description)
    End Function

    Private Function Add(ByVal prefix As String, ByVal objectClass As String, ByVal description As String) As String
        Dim name As String = prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
        Ldap("ldapmodify", "", $"dn: CN={name},{Users}{vbLf}changetype: add{vbLf}objectClass: {objectClass}{vbLf}sAMAccountName: {name}{vbLf}" &
             If(description = "", "", $"description: {description}{vbLf}"))
        Return name
    End Function

    ''' <summary>The values of an attribute of CN=name in the Users container, as the server holds them.</summary>
    Public Function Values(ByVal name As String, ByVal attribute As String) As List(Of String)
        Dim output As String = Ldap("ldapsearch", $"-LLL -o ldif-wrap=no -b CN={name},{Users} -s base {attribute}", "")
        Return (From line In output.Split(CChar(vbLf)) Where line.StartsWith(attribute & ": ")
                Select line.Substring(attribute.Length + 2)).ToList()
    End Function

    ''' <summary>
    ''' Runs a test's work on a UI thread of its own, as the program runs its forms; its failure is
    ''' thrown here.
    ''' </summary>
    Public Sub OnUi(ByVal action As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Threading.Thread(Sub()
                                               Try
                                                   action()
                                               Catch ex As Exception
                                                   failure = ex
                                               End Try
                                           End Sub)
        thread.SetApartmentState(Threading.ApartmentState.STA)
        thread.Start()
        thread.Join()
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>Calls a control's protected On... method, which raises the event as a user's action does.</summary>
    Public Sub Raise(ByVal target As Control, ByVal method As String, ByVal args As EventArgs)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {args.GetType()}, Nothing).Invoke(target, {args})
    End Sub

    ''' <summary>A drag of the list's selection, as its ItemDrag hands it on.</summary>
    Public Function Drop(ByVal from As ListView) As DragEventArgs
        Return New DragEventArgs(New DataObject(from.SelectedItems), 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
    End Function

    ''' <summary>
    ''' Runs the answer on the next dialog that opens (a modal form or a message box), from a timer
    ''' on this thread, while the code under test waits for that dialog.
    ''' </summary>
    Public Sub OnNextDialog(ByVal answer As Action(Of Form))
        Dim before As List(Of Form) = Application.OpenForms.Cast(Of Form).ToList()
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso Not before.Contains(f))
                                   If dialog Is Nothing Then Return
                                   timer.Dispose()
                                   answer(dialog)
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>Clicks the dialog's button with this text, and gives back the text of a message box.</summary>
    Public Function Click(ByVal dialog As Form, ByVal button As String) As String
        Dim all As New List(Of Control)
        Dim walk As Action(Of Control) = Sub(c)
                                             all.Add(c)
                                             For Each child As Control In c.Controls
                                                 walk(child)
                                             Next
                                         End Sub
        walk(dialog)
        CType(all.First(Function(c) TypeOf c Is Button AndAlso c.Text.Replace("&", "") = button), Button).PerformClick()
        ' Mono's message box draws its text itself and keeps it in this field.
        Return CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(dialog))
    End Function

End Module
