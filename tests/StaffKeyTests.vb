' Shift+F1 (担当者): the staff number, checked against the staff master, shown in the header and
' written to the settings at the end.
Option Strict On
Imports PrintRange = Frmプリント範囲.mFrmプリント範囲
Imports T = SK5103Tests.SettingsScreenTests

Public Class StaffKeyTests

    ''' <summary>
    ''' lblHP8 in the header shows the staff number as text.
    ''' </summary>
    Private Shared Function HeaderStaff() As String
        Return Find(Of Label)(Open(Of PrintRange)().CntHP, "lblHP8").Text
    End Function

    Public Sub TestKnownStaffIsTaken()
        Dim ds As DataSet = Db()
        Dim r As DataRow = ds.Tables("TANTO").NewRow()
        ' Staff 7 is added under the company from the settings before the run, so the number typed
        ' in the dialog is in the staff master.
        r("KAISYA") = CInt(Setting("Xml会社")) : r("TANTO") = 7 : r("NM") = "試験" : r("TLEVEL") = 1
        ds.Tables("TANTO").Rows.Add(r)
        SaveDb(ds)
        Run(T.Shown(), T.Key(Keys.F1 Or Keys.Shift), T.Type("7"),
            S("no message, header: F1", Function() Open(Of cls共通.mFrmPassWord)() Is Nothing AndAlso MsgBoxForm() Is Nothing,
              Sub()
                  Equal(7L, Open(Of PrintRange)().glngIni担当者, "staff")
                  ' The number appears padded to five digits: 7 becomes "00007".
                  Equal("00007", HeaderStaff(), "staff in the header")
                  Press(Open(Of PrintRange)(), Keys.F1)
              End Sub))
        ' The staff is written to the settings only when F1 ends the program.
        Equal("00007", Setting("Xml担当者"), "staff in the settings")
    End Sub

    Public Sub TestUnknownStaffIsRefused()
        ' The old staff is read before the run, as stored in the settings.
        Dim old As String = Setting("Xml担当者")
        Run(T.Shown(), T.Key(Keys.F1 Or Keys.Shift), T.Type("98765"), CloseMsgBox(),
            S("header: F1", Function() MsgBoxForm() Is Nothing,
              Sub()
                  Equal(CLng(old), Open(Of PrintRange)().glngIni担当者, "staff")
                  ' A refused number leaves the header showing the earlier staff, unchanged.
                  Equal(old, HeaderStaff(), "staff in the header")
                  Press(Open(Of PrintRange)(), Keys.F1)
              End Sub))
        Check(Messages.Single().Contains("98765"), "refusal names the number")
        Equal(old, Setting("Xml担当者"), "staff in the settings")
    End Sub

End Class
