' Helpers for the tests: the program's folder (settings and stand-in database) and a script of
' steps that drives the running program on a WinForms timer, as a user would.
Option Strict On
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>One step: when Ready holds, Act runs once.</summary>
Public Class TestStep
    Public Name As String
    Public Ready As Func(Of Boolean)
    Public Act As Action
End Class

Public Module Kit

    Public ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory
    Public ReadOnly SettingsFile As String = Path.Combine(Dir, "INI", "MATE_初期設定.xml")
    Public ReadOnly DbFile As String = Path.Combine(Dir, "MATE.xml")
    ''' <summary>The texts of the message boxes closed by CloseMsgBox, in order.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Function Setting(ByVal name As String) As String
        Return XDocument.Load(SettingsFile).Root.Element(name).Value
    End Function

    Public Sub SetSetting(ByVal name As String, ByVal value As String)
        Dim doc As XDocument = XDocument.Load(SettingsFile)
        doc.Root.Element(name).Value = value
        doc.Save(SettingsFile)
    End Sub

    Public Function Db() As DataSet
        Dim ds As New DataSet
        ds.ReadXml(DbFile, XmlReadMode.ReadSchema)
        Return ds
    End Function

    Public Sub SaveDb(ByVal ds As DataSet)
        ds.WriteXml(DbFile, XmlWriteMode.WriteSchema)
    End Sub

    Public Function S(ByVal name As String, ByVal ready As Func(Of Boolean), ByVal act As Action) As TestStep
        Return New TestStep With {.Name = name, .Ready = ready, .Act = act}
    End Function

    ''' <summary>Starts the program as its Sub Main does and runs the steps in order while it
    ''' runs. Fails when a step is still waiting after the time limit or when the program ends
    ''' before all steps ran.</summary>
    Public Sub Run(ByVal ParamArray steps() As TestStep)
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        Dim q As New Queue(Of TestStep)(steps)
        Dim timer As New Timer With {.Interval = 200}
        Dim deadline As Date = Now.AddSeconds(60)
        Dim failure As String = Nothing
        AddHandler timer.Tick,
            Sub()
                If q.Count = 0 Then Exit Sub
                If Now > deadline Then
                    failure = "timed out waiting for step: " & q.Peek.Name & " (open: " & String.Join(", ", OpenForms().Select(Function(f) f.GetType.Name & " '" & f.Text & "'")) & ")"
                    q.Clear()
                    For Each f As Form In Enumerable.Reverse(OpenForms())
                        f.Close()
                    Next
                    Exit Sub
                End If
                If Not q.Peek.Ready() Then Exit Sub
                ' Mono's timer doesn't tick while its Tick handler runs, so a step that opens a
                ' modal window runs from a one-shot timer of its own.
                Dim st As TestStep = q.Dequeue()
                Dim once As New Timer With {.Interval = 1}
                AddHandler once.Tick, Sub()
                                          once.Stop()
                                          st.Act()
                                      End Sub
                once.Start()
            End Sub
        timer.Start()
        mFrmSK5103.Main()
        timer.Stop()
        If failure IsNot Nothing Then Throw New Exception(failure)
        If q.Count > 0 Then Throw New Exception("the program ended before step: " & q.Peek.Name)
    End Sub

    Public Function OpenForms() As List(Of Form)
        Return Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
    End Function

    ''' <summary>The open form of type T, or Nothing.</summary>
    Public Function Open(Of T As Form)() As T
        Return OpenForms().OfType(Of T).LastOrDefault()
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        Return CType(parent.Controls.Find(name, True).FirstOrDefault(), T)
    End Function

    ''' <summary>A key pressed on a form (its KeyDown handlers run as for a real key).</summary>
    Public Sub Press(ByVal target As Control, ByVal key As Keys)
        Dim m As MethodInfo = GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        m.Invoke(target, New Object() {New KeyEventArgs(key)})
    End Sub

    ''' <summary>The text of message n in the stand-in database.</summary>
    Public Function Msg(ByVal n As Integer) As String
        Return CStr(Db().Tables("MSG").Select("MSGNO = " & n)(0)("MSG"))
    End Function

    ''' <summary>The open message box, or Nothing.</summary>
    Public Function MsgBoxForm() As Form
        Return OpenForms().LastOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
    End Function

    Public Function MsgBoxText(ByVal f As Form) As String
        Return CStr(f.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
    End Function

    ''' <summary>A step that waits for a message box, keeps its text in Messages and closes it.</summary>
    Public Function CloseMsgBox() As TestStep
        Return S("message box", Function() MsgBoxForm() IsNot Nothing,
                 Sub()
                     Dim f As Form = MsgBoxForm()
                     Messages.Add(MsgBoxText(f))
                     f.Close()
                 End Sub)
    End Function

    ''' <summary>A Mono common dialog (file or print dialog), or Nothing.</summary>
    Public Function CommonDialogForm() As Form
        Return OpenForms().LastOrDefault(Function(f) f.GetType.Name = "DialogForm")
    End Function

    ''' <summary>A step that types a file name into the save dialog and accepts it, or cancels
    ''' it when fileName is Nothing.</summary>
    Public Function SaveAs(ByVal fileName As String) As TestStep
        Return S("save dialog", Function() CommonDialogForm() IsNot Nothing,
                 Sub()
                     Dim f As Form = CommonDialogForm()
                     If fileName Is Nothing Then
                         CType(f.CancelButton, Button).PerformClick()
                     Else
                         f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                         CType(f.AcceptButton, Button).PerformClick()
                     End If
                 End Sub)
    End Function

    ''' <summary>For a job that ends the process (VB's End): the test passes when the process
    ''' ends and then the check holds.</summary>
    Public Sub ExpectEnd(ByVal checkAtEnd As Action)
        AddHandler AppDomain.CurrentDomain.ProcessExit,
            Sub()
                Try
                    checkAtEnd()
                    Console.WriteLine("#TEST-OK")
                Catch ex As Exception
                    Console.WriteLine(ex.ToString())
                End Try
            End Sub
    End Sub

    Public Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New Exception("check failed: " & what)
    End Sub

    Public Sub Equal(Of T)(ByVal expected As T, ByVal actual As T, ByVal what As String)
        If Not Object.Equals(expected, actual) Then Throw New Exception(String.Format("{0}: expected <{1}> but was <{2}>", what, expected, actual))
    End Sub

End Module
