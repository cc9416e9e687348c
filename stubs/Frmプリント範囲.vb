' Stand-in for Frmプリント範囲.mFrmプリント範囲, the "print range" screen of the common library. It lays
' itself out from the item, radio and check definitions the program hands it, raises the focus,
' text, radio and function-key events the program handles, keeps the staff number (Shift+F1) and
' the store/department/supplier/maker/season choices ticked in its check lists.
Imports System.Globalization

Namespace Frmプリント範囲

    Public Structure 店舗選択行
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure 部門選択行
        Public blnBSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Structure 選択行
        Public blnSEL As Boolean
        Public intCd As Integer
    End Structure

    ''' <summary>A list of codes shown in a check list; subTick follows the operator's check marks.</summary>
    Public MustInherit Class 選択
        Friend MustOverride Sub subSet(ByVal c As Integer())
        Friend MustOverride Sub subTick(ByVal i As Integer, ByVal b As Boolean)
    End Class

    Public Class mFrm店舗選択
        Inherits 選択
        Public mintTenpo_Max As Integer
        Public mudtTENPO_SET As 店舗選択行() = {}
        Friend Overrides Sub subSet(ByVal c As Integer())
            mintTenpo_Max = c.Length
            ReDim mudtTENPO_SET(c.Length - 1)
            For i As Integer = 0 To c.Length - 1 : mudtTENPO_SET(i).intCd = c(i) : Next
        End Sub
        Friend Overrides Sub subTick(ByVal i As Integer, ByVal b As Boolean)
            mudtTENPO_SET(i).blnTSEL = b
        End Sub
    End Class

    Public Class mFrm部門選択
        Inherits 選択
        Public mintBumon_Max As Integer
        Public mudtBUMON_SET As 部門選択行() = {}
        Friend Overrides Sub subSet(ByVal c As Integer())
            mintBumon_Max = c.Length
            ReDim mudtBUMON_SET(c.Length - 1)
            For i As Integer = 0 To c.Length - 1 : mudtBUMON_SET(i).intCd = c(i) : Next
        End Sub
        Friend Overrides Sub subTick(ByVal i As Integer, ByVal b As Boolean)
            mudtBUMON_SET(i).blnBSEL = b
        End Sub
    End Class

    Public Class mFrm仕入選択
        Inherits 選択
        Public mintSiire_Max As Integer
        Public mudtSiire_SET As 選択行() = {}
        Friend Overrides Sub subSet(ByVal c As Integer())
            mintSiire_Max = c.Length
            ReDim mudtSiire_SET(c.Length - 1)
            For i As Integer = 0 To c.Length - 1 : mudtSiire_SET(i).intCd = c(i) : Next
        End Sub
        Friend Overrides Sub subTick(ByVal i As Integer, ByVal b As Boolean)
            mudtSiire_SET(i).blnSEL = b
        End Sub
    End Class

    Public Class mFrmメーカー選択
        Inherits 選択
        Public mintmaker_Max As Integer
        Public mudtmaker_SET As 選択行() = {}
        Friend Overrides Sub subSet(ByVal c As Integer())
            mintmaker_Max = c.Length
            ReDim mudtmaker_SET(c.Length - 1)
            For i As Integer = 0 To c.Length - 1 : mudtmaker_SET(i).intCd = c(i) : Next
        End Sub
        Friend Overrides Sub subTick(ByVal i As Integer, ByVal b As Boolean)
            mudtmaker_SET(i).blnSEL = b
        End Sub
    End Class

    Public Class mFrm季節選択
        Inherits 選択
        Public mintKisetu_Max As Integer
        Public mudtKISETU_SET As 選択行() = {}
        Friend Overrides Sub subSet(ByVal c As Integer())
            mintKisetu_Max = c.Length
            ReDim mudtKISETU_SET(c.Length - 1)
            For i As Integer = 0 To c.Length - 1 : mudtKISETU_SET(i).intCd = c(i) : Next
        End Sub
        Friend Overrides Sub subTick(ByVal i As Integer, ByVal b As Boolean)
            mudtKISETU_SET(i).blnSEL = b
        End Sub
    End Class

    Public Class mFrmプリント範囲
        Inherits Form

        Public Structure 項目
            Public mstrName As String
            Public mintFlag, mintKey, mintPosX, mintPosY, mintIndex, mintTabStop, mintHome, mintOrder, mintNoteFlag As Integer
            Public mstrNoteContents As String
            Public mintToTxtFlag As Integer
            Public mstrInitFrom, mstrInitTo As String
            Public mlngInitFrom, mlngInitTo As Long
            Public mintNnsMaxByte, mintCopyFlag As Integer
            Public mstrMemo1, mstrMemo2 As String
        End Structure

        ''' <summary>A group box of up to 8 check boxes or radio buttons (button n: Flag, X, Y, caption, checked).</summary>
        Public Structure チェックボックス項目
            Public mintFlag As Integer
            Public mstrGbxNm As String
            Public mintLocationX, mintLocationY, mintSizeWidth, mintSizeHeight As Integer
            Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
            Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
            Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
            Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
            Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
        End Structure

        Public Structure Command項目
            Public mstrConnand As String
        End Structure

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Public gudtCommandData() As Command項目
        Public gudtチェックボックス項目Data() As チェックボックス項目
        Public gudtラジオボックス項目Data() As チェックボックス項目
        Public gudt項目Data() As 項目
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        Public mcnnMate As System.Data.OracleClient.OracleConnection
        Public gobjCommDB As clsCommDB.mclsCommDB
        Public glngIni担当者 As Long
        Public mblnERR_On As Boolean
        Public mstr画面定義_File As String

        Public CntHP As New cntHaedPanel86.cntHeadPanel86 With {.Name = "CntHP", .Dock = DockStyle.Top}
        Public WithEvents CntFP As New cntFkeyPanel86.cntFkeyPanel86 With {.Name = "CntFP", .Dock = DockStyle.Bottom, .Height = 100}
        ''' <summary>The caption of item 2 (年月); visible when that item is on the screen.</summary>
        Public lbl年月 As New Label With {.Name = "lbl年月", .Visible = False}

        ' Box k*2-1 is the From box and k*2 the To box of item k (the program's C_…F/C_…T numbers).
        Public txt店舗From, txt店舗To, txt年月From, txt年月To, txt日付From, txt日付To, txt大分類From, txt大分類To,
            txt分類From, txt分類To, txt部門From, txt部門To, txt仕入先From, txt仕入先To, txtメーカーFrom, txtメーカーTo,
            txt商品From, txt商品To, txt得意先From, txt得意先To, txt担当者From, txt担当者To, txtクラスFrom, txtクラスTo,
            txt委託From, txt委託To, txtレポートFrom, txtレポートTo, txtレジFrom, txtレジTo, txt品番From, txt品番To,
            txtカラーFrom, txtカラーTo, txtサイズFrom, txtサイズTo, txt季節From, txt季節To, txt年月日From, txt年月日To,
            txt年月日２From, txt年月日２To, txt年月日３From, txt年月日３To, txt年月日４From, txt年月日４To As NnsTextBox.NnsTextBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8,
            rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8,
            rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As RadioButton

        Public gFrm店舗選択 As New mFrm店舗選択
        Public gFrm部門選択 As New mFrm部門選択
        Public gFrm仕入選択 As New mFrm仕入選択
        Public gFrmメーカー選択 As New mFrmメーカー選択
        Public gFrm季節選択 As New mFrm季節選択

        Private Shared ReadOnly mItem As String() = Split("店舗 年月 日付 大分類 分類 部門 仕入先 メーカー 商品 得意先 担当者 クラス 委託 レポート レジ 品番 カラー サイズ 季節 年月日 年月日２ 年月日３ 年月日４")
        ''' <summary>The items whose flag 10/11 shows check list 101..105 (store, department, supplier, maker, season).</summary>
        Private Shared ReadOnly mLstItem As Integer() = {0, 1, 6, 7, 8, 19}
        Private mTxt(46) As NnsTextBox.NnsTextBox
        Private mShown(46) As Boolean
        Private mLst(5) As CheckedListBox
        Private mSel As 選択()

        Public Sub New()
            ClientSize = New Size(1000, 690)
            FormBorderStyle = FormBorderStyle.FixedSingle
            MaximizeBox = False
            StartPosition = FormStartPosition.CenterScreen
            KeyPreview = True
            Controls.AddRange({CntHP, CntFP, lbl年月})
            mSel = {Nothing, gFrm店舗選択, gFrm部門選択, gFrm仕入選択, gFrmメーカー選択, gFrm季節選択}
            For i As Integer = 1 To 46
                Dim n As Integer = i
                Dim t As New NnsTextBox.NnsTextBox With {.Name = "txt" & mItem((i - 1) \ 2) & If(i Mod 2 = 1, "From", "To"), .Visible = False}
                Me.GetType().GetField(t.Name).SetValue(Me, t)
                mTxt(i) = t
                AddHandler t.Enter, Sub() RaiseEvent Frmプリント範囲_Got(n)
                AddHandler t.Leave, Sub() RaiseEvent Frmプリント範囲_Lost(n)
                AddHandler t.TextChanged, Sub()
                                              subErrChk()
                                              RaiseEvent Frmプリント範囲_Txtchg(n)
                                          End Sub
                AddHandler t.KeyDown, Sub(s As Object, e As KeyEventArgs)
                                          If e.KeyCode <> Keys.Enter Then Return
                                          RaiseEvent Frmプリント範囲_TxtIn(n)
                                          SelectNextControl(t, True, True, True, True)
                                      End Sub
                Controls.Add(t)
            Next
            For i As Integer = 1 To 5
                Dim n As Integer = i
                mLst(i) = New CheckedListBox With {.Name = "lst" & mItem(mLstItem(i) - 1), .CheckOnClick = True, .MultiColumn = True, .ColumnWidth = 145, .Visible = False}
                AddHandler mLst(i).Enter, Sub() RaiseEvent Frmプリント範囲_Got(100 + n)
                AddHandler mLst(i).Leave, Sub() RaiseEvent Frmプリント範囲_Lost(100 + n)
                AddHandler mLst(i).ItemCheck, Sub(s As Object, e As ItemCheckEventArgs) mSel(n).subTick(e.Index, e.NewValue = CheckState.Checked)
                Controls.Add(mLst(i))
            Next
            For g As Integer = 1 To 3
                For b As Integer = 1 To 8
                    Me.GetType().GetField("rbn" & g & "_" & b).SetValue(Me, New RadioButton With {.Name = "rbn" & g & "_" & b, .AutoSize = True})
                Next
            Next
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            glngIni担当者 = CLng(gobjCommDB.Xml初期設定.Xml担当者)
            subLayout()
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        Private Sub subLayout()
            For k As Integer = 1 To 23
                With gudt項目Data(k)
                    Dim f As NnsTextBox.NnsTextBox = mTxt(k * 2 - 1), t As NnsTextBox.NnsTextBox = mTxt(k * 2)
                    Dim strFmt As String = If(k = 2, "yyyy/MM", "yyyy/MM/dd")
                    For Each b As NnsTextBox.NnsTextBox In {f, t}
                        If .mintNoteFlag = 2 Then
                            b.MaxLength = strFmt.Length
                            b.Text = Today.ToString(strFmt, CultureInfo.InvariantCulture)
                        Else
                            b.MaxLength = If(.mintNnsMaxByte > 0, .mintNnsMaxByte, 32767)
                            b.Text = If(k = 16, If(b Is f, .mstrInitFrom, .mstrInitTo), CStr(If(b Is f, .mlngInitFrom, .mlngInitTo)))
                        End If
                        b.TabIndex = .mintIndex * 2 + If(b Is f, 0, 1)
                        b.TabStop = .mintTabStop <> 0
                    Next
                    If .mintFlag = 0 Then Continue For
                    Dim cap As Label = If(k = 2, lbl年月, New Label)
                    cap.Text = .mstrName.Trim
                    cap.TextAlign = ContentAlignment.MiddleRight
                    cap.SetBounds(.mintPosX - 175, .mintPosY, 170, 20)
                    cap.Visible = True
                    Controls.Add(cap)
                    If .mintFlag = 10 OrElse .mintFlag = 11 Then
                        Dim l As Integer = Array.IndexOf(mLstItem, k)
                        If l < 1 Then Continue For
                        mLst(l).SetBounds(.mintPosX, .mintPosY, 590, 46)
                        mLst(l).TabIndex = .mintIndex * 2
                        mLst(l).Visible = True
                        Continue For
                    End If
                    Dim w As Integer = Math.Max(40, Math.Min(f.MaxLength, 20) * 8 + 8)
                    f.SetBounds(.mintPosX, .mintPosY, w, 20)
                    f.Visible = True
                    mShown(k * 2 - 1) = True
                    If .mintToTxtFlag = 1 Then
                        Dim p As New Point(.mintPosX + w + 4, .mintPosY + 3)
                        Controls.Add(New Label With {.Text = "～", .Location = p, .AutoSize = True})
                        t.SetBounds(.mintPosX + w + 24, .mintPosY, w, 20)
                        t.Visible = True
                        mShown(k * 2) = True
                    End If
                End With
            Next
            For g As Integer = 1 To 3
                subGroup(gudtラジオボックス項目Data, g, True)
            Next
            For g As Integer = 1 To 2
                subGroup(gudtチェックボックス項目Data, g, False)
            Next
            subErrChk()
        End Sub

        Private Sub subGroup(ByVal d As チェックボックス項目(), ByVal g As Integer, ByVal blnRadio As Boolean)
            If d Is Nothing OrElse d.Length <= g OrElse d(g).mintFlag = 0 Then Exit Sub
            Dim v As Object = d(g)
            Dim gb As New GroupBox With {.Text = d(g).mstrGbxNm.Trim, .Bounds = New Rectangle(d(g).mintLocationX, d(g).mintLocationY, d(g).mintSizeWidth, d(g).mintSizeHeight), .TabIndex = 100 + g}
            For n As Integer = 1 To 8
                Dim nn As Integer = n
                If Not fncField(v, "mblnchkNm" & n & "Flag") Then Continue For
                Dim b As ButtonBase
                If blnRadio Then
                    Dim r As RadioButton = Me.GetType().GetField("rbn" & g & "_" & n).GetValue(Me)
                    r.Checked = fncField(v, "mblnchkNm" & n & "_Chk")
                    AddHandler r.CheckedChanged, Sub()
                                                     If Not r.Checked Then Return
                                                     Select Case g
                                                         Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(nn)
                                                         Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(nn)
                                                         Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(nn)
                                                     End Select
                                                 End Sub
                    b = r
                Else
                    Dim c As New CheckBox With {.Name = "chk" & g & "_" & n, .AutoSize = True, .Checked = fncField(v, "mblnchkNm" & n & "_Chk")}
                    AddHandler c.CheckedChanged, Sub()
                                                     If g = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(nn) Else RaiseEvent Frmプリント範囲_Chk2chg(nn)
                                                 End Sub
                    b = c
                End If
                b.Text = fncField(v, "mstrchkNm" & n)
                b.Location = New Point(fncField(v, "mintchkNm" & n & "_X"), fncField(v, "mintchkNm" & n & "_Y"))
                gb.Controls.Add(b)
            Next
            Controls.Add(gb)
        End Sub

        Private Shared Function fncField(ByVal v As Object, ByVal strName As String) As Object
            Return v.GetType().GetField(strName).GetValue(v)
        End Function

        ''' <summary>mblnERR_On: some box on the screen holds what its item can't take.</summary>
        Private Sub subErrChk()
            If gudt項目Data Is Nothing Then Exit Sub
            mblnERR_On = False
            For i As Integer = 1 To 46
                If mShown(i) AndAlso Not fncFits((i + 1) \ 2, mTxt(i).Text) Then mblnERR_On = True
            Next
        End Sub

        Private Function fncFits(ByVal k As Integer, ByVal s As String) As Boolean
            Dim d As Date, l As Long
            If k = 16 Then Return True
            If gudt項目Data(k).mintNoteFlag = 2 Then Return Date.TryParseExact(s, If(k = 2, "yyyy/MM", "yyyy/MM/dd"), CultureInfo.InvariantCulture, DateTimeStyles.None, d)
            Return Long.TryParse(s, NumberStyles.Integer, CultureInfo.InvariantCulture, l)
        End Function

        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode >= Keys.F1 AndAlso e.KeyCode <= Keys.F12 Then
                subKey(e.KeyCode - Keys.F1 + If(e.Shift, 13, 1))
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down
            subKey(e)
        End Sub

        Private Sub subKey(ByVal n As Integer)
            If Not Fkey(n) Then Exit Sub
            If n = 13 Then sub担当者() Else RaiseEvent Frmプリント範囲_Out(n)
        End Sub

        ''' <summary>Key 13 (担当者): takes a staff number that the staff master knows.</summary>
        Private Sub sub担当者()
            Using d As New cls共通.mFrmPassWord("担当者番号", False)
                If d.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                If StandIn.MateDB.Rows("TANTO", "KAISYA = " & fncKaisya() & " AND TANTO = " & d.mintPassWord).Length = 0 Then
                    MsgBox("担当者 " & d.mintPassWord & " は登録されていません。")
                    Exit Sub
                End If
                glngIni担当者 = d.mintPassWord
            End Using
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
        End Sub

        Private Function fncKaisya() As Integer
            Return CInt(gobjCommDB.Xml初期設定.Xml会社)
        End Function

        ''' <summary>Fills check list i and its selection holder with the company's rows, none ticked.</summary>
        Private Sub subFill(ByVal i As Integer, ByVal strTable As String, ByVal strCol As String, Optional ByVal strWhere As String = "")
            Dim rows As DataRow() = StandIn.MateDB.Table(strTable).Select("KAISYA = " & fncKaisya() & strWhere, strCol)
            Dim c(rows.Length - 1) As Integer
            mLst(i).Items.Clear()
            For j As Integer = 0 To rows.Length - 1
                c(j) = CInt(rows(j)(strCol))
                mLst(i).Items.Add(c(j) & " " & rows(j)("NM").ToString)
            Next
            mSel(i).subSet(c)
        End Sub

        Public Sub Sub店舗自由選択()
            subFill(1, "TENPO", "TENPO")
        End Sub

        Public Sub Sub部門自由選択()
            subFill(2, "BUMON", "BUMON")
        End Sub

        Public Sub Subメーカー自由選択()
            subFill(4, "MAKER", "MAKER")
        End Sub

        Public Sub Sub季節自由選択()
            subFill(5, "SNAME", "CD", " AND MAIN = 3")
        End Sub

    End Class

End Namespace
