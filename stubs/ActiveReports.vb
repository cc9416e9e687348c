' Stand-in for DataDynamics ActiveReports (report engine, preview viewer, toolbar, PDF export).
' A report lays out its sections as text: each control sits in a character grid (10 columns and
' 5 lines per inch of its Left/Top), a page holds the page header and up to DetailsPerPage detail
' records, and a group header whose DataField changes (NewPage="Before") starts a new page.
' The document's pages are shown as text by the viewer, printed through a PrintDocument and
' written by PdfExport as a PDF with a non-embedded Japanese CID font.
Option Strict On

Imports System.Linq
Imports System.Xml

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        All
    End Enum

    Public Class ARControl
        Public Name As String
        Public Visible As Boolean = True
        Public Left, Top, Width As Single
        Friend Positioned As Boolean
        Public Overridable Property Text As String = ""
    End Class

    Public Class TextBox
        Inherits ARControl
        Public DataField As String = ""
        Public SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Picture
        Inherits ARControl
        Public Image As System.Drawing.Image
    End Class

    Public Class ControlCollection
        Inherits List(Of ARControl)
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As ARControl
            Get
                Return Find(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class Section
        Public Name As String
        Public DataField As String = ""
        Public NewPage As String = ""
        Public ReadOnly Property Controls As New ControlCollection
        Friend Report As ActiveReport
        Public Event Format As EventHandler
        Public Event BeforePrint As EventHandler

        ''' <summary>
        ''' The bookmark is kept only as a label in a flat list, with no link to the page it was
        ''' added on. Bookmarks in the real document take the reader to their page.
        ''' </summary>
        Public Sub AddBookmark(ByVal label As String)
            Report.Document.Bookmarks.Add(label)
        End Sub

        ''' <summary>Raises Format and BeforePrint and returns the section's lines.</summary>
        Friend Function Render(ByVal page As Integer) As List(Of String)
            RaiseEvent Format(Me, EventArgs.Empty)
            RaiseEvent BeforePrint(Me, EventArgs.Empty)
            Dim lines As New List(Of String)
            For Each c In Controls.Where(Function(x) x.Positioned).OrderBy(Function(x) x.Left)
                Dim row = CInt(Math.Round(c.Top * 5)), col = CInt(Math.Round(c.Left * 10))
                While lines.Count <= row : lines.Add("") : End While
                Dim s = If(c.Visible, Report.TextOf(c, page), "")
                If s = "" Then Continue For
                Dim w = TextWidth(lines(row))
                lines(row) = If(w < col, lines(row) & Space(col - w), If(w > 0, lines(row) & " ", "")) & s
            Next
            Return lines
        End Function

        Friend Shared Function TextWidth(ByVal s As String) As Integer
            Dim w = 0
            For Each ch In s
                Dim u = AscW(ch)
                w += If(u >= &H1100 AndAlso Not (u >= &HFF61 AndAlso u <= &HFF9F), 2, 1)
            Next
            Return w
        End Function
    End Class

    Public Class ReportHeader : Inherits Section : End Class
    Public Class PageHeader : Inherits Section : End Class
    Public Class GroupHeader : Inherits Section : End Class
    Public Class Detail : Inherits Section : End Class
    Public Class GroupFooter : Inherits Section : End Class
    Public Class PageFooter : Inherits Section : End Class
    Public Class ReportFooter : Inherits Section : End Class

    Public Class SectionCollection
        Inherits List(Of Section)
        Default Public Overloads ReadOnly Property Item(ByVal name As String) As Section
            Get
                Return Find(Function(s) String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
    End Class

    Public Class Field
        Public Name As String
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mFields As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)
        Public Sub Add(ByVal name As String)
            mFields(name) = New Field With {.Name = name}
        End Sub
        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Dim f As Field = Nothing
                mFields.TryGetValue(name, f)
                Return f
            End Get
        End Property
    End Class

    Public Class ActiveReport
        ''' <summary>
        ''' Here a page breaks after a fixed count of detail records, however tall they are. The
        ''' real engine breaks a page when the next section no longer fits the printable height.
        ''' </summary>
        Public Const DetailsPerPage As Integer = 5
        Private Const PageCountMark As String = ChrW(1)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Global.DataDynamics.ActiveReports.Document.Document

        Public Event DataInitialize As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean = True
        End Class

        ''' <summary>Reads the layout resource: a Report element holding one element per section
        ''' (its type as element name), each holding its controls in order.</summary>
        Public Sub LoadLayout(ByVal type As Type, ByVal name As String)
            Dim x As New XmlDocument
            Using st = type.Assembly.GetManifestResourceStream(name)
                x.Load(st)
            End Using
            Sections.Clear()
            For Each se As XmlElement In x.DocumentElement.ChildNodes.OfType(Of XmlElement)()
                Dim s = CType(Activator.CreateInstance(System.Type.GetType(GetType(Section).Namespace & "." & se.Name, True)), Section)
                s.Name = se.GetAttribute("Name") : s.DataField = se.GetAttribute("DataField")
                s.NewPage = se.GetAttribute("NewPage") : s.Report = Me
                For Each ce As XmlElement In se.ChildNodes.OfType(Of XmlElement)()
                    Dim c = CType(Activator.CreateInstance(System.Type.GetType(GetType(Section).Namespace & "." & ce.Name, True)), ARControl)
                    c.Name = ce.GetAttribute("Name")
                    c.Text = ce.GetAttribute("Text")
                    c.Visible = ce.GetAttribute("Visible") <> "False"
                    c.Positioned = ce.HasAttribute("Top")
                    c.Left = Num(ce, "Left") : c.Top = Num(ce, "Top") : c.Width = Num(ce, "Width")
                    If TypeOf c Is TextBox Then CType(c, TextBox).DataField = ce.GetAttribute("DataField")
                    s.Controls.Add(c)
                Next
                Sections.Add(s)
            Next
        End Sub

        Private Shared Function Num(ByVal e As XmlElement, ByVal a As String) As Single
            Return If(e.HasAttribute(a), Single.Parse(e.GetAttribute(a), Globalization.CultureInfo.InvariantCulture), 0)
        End Function

        Friend Function TextOf(ByVal c As ARControl, ByVal page As Integer) As String
            Dim t = TryCast(c, TextBox)
            If TypeOf c Is Line Then Return New String("-"c, CInt(c.Width * 10))
            ' A Picture's Image is never drawn, shown or exported here. The real engine renders
            ' the image.
            If TypeOf c Is Picture Then Return ""
            If t Is Nothing OrElse t.DataField = "" Then Return c.Text
            Select Case t.DataField
                Case "PageNumber" : Return CStr(page)
                Case "PageCount" : Return If(t.SummaryRunning = SummaryRunning.All, CStr(page), PageCountMark)
            End Select
            Dim f = Fields(t.DataField)
            Return If(f Is Nothing OrElse f.Value Is Nothing, "", f.Value.ToString())
        End Function

        Public Sub Run()
            Run(False)
        End Sub

        ''' <summary>Fetches every record and lays out the document's pages.</summary>
        Public Sub Run(ByVal syncDocument As Boolean)
            Dim pages = Document.Pages
            pages.Clear()
            Document.Bookmarks.Clear()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim ph = Sec(Of PageHeader)(), gh = Sec(Of GroupHeader)(), det = Sec(Of Detail)()
            Dim pf = Sec(Of PageFooter)(), gf = Sec(Of GroupFooter)()
            Dim body As New List(Of String), count = 0, key As Object = Nothing
            Dim rh = Sec(Of ReportHeader)()
            If rh IsNot Nothing Then body.AddRange(rh.Render(1))
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Dim newKey As Object = Nothing
                If gh IsNot Nothing AndAlso gh.DataField <> "" Then newKey = Fields(gh.DataField)?.Value
                Dim newGroup = count = 0 OrElse Not Equals(newKey, key)
                If count > 0 AndAlso newGroup AndAlso gf IsNot Nothing Then body.AddRange(gf.Render(pages.Count + 1))
                If count >= DetailsPerPage OrElse (count > 0 AndAlso newGroup AndAlso gh IsNot Nothing AndAlso gh.NewPage = "Before") Then
                    EndPage(body, pf) : count = 0
                End If
                key = newKey
                Dim lines = det.Render(pages.Count + 1)
                If count = 0 AndAlso ph IsNot Nothing Then body.AddRange(ph.Render(pages.Count + 1))
                If newGroup AndAlso gh IsNot Nothing Then body.AddRange(gh.Render(pages.Count + 1))
                body.AddRange(lines)
                count += 1
            Loop
            If gf IsNot Nothing AndAlso count > 0 Then body.AddRange(gf.Render(pages.Count + 1))
            Dim rf = Sec(Of ReportFooter)()
            If rf IsNot Nothing Then body.AddRange(rf.Render(pages.Count + 1))
            If body.Count > 0 Then EndPage(body, pf)
            For i = 0 To pages.Count - 1
                pages(i) = pages(i).Replace(PageCountMark, CStr(pages.Count))
            Next
            Document.RaiseChanged()
        End Sub

        Private Sub EndPage(ByVal body As List(Of String), ByVal pf As Section)
            If pf IsNot Nothing Then body.AddRange(pf.Render(Document.Pages.Count + 1))
            Document.Pages.Add(String.Join(vbCrLf, body.Select(Function(l) l.TrimEnd())).TrimEnd())
            body.Clear()
        End Sub

        Private Function Sec(Of T As Section)() As T
            Return Sections.OfType(Of T)().FirstOrDefault()
        End Function
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document

    Public Class Document
        ''' <summary>Each page's text, lines separated by CR LF.</summary>
        Public ReadOnly Property Pages As New List(Of String)
        Public ReadOnly Property Bookmarks As New List(Of String)
        Public ReadOnly Property Printer As Printer
        Friend Event Changed As EventHandler

        Public Sub New()
            Printer = New Printer(Me)
        End Sub

        Friend Sub RaiseChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        ''' <summary>Prints the pages on Printer, after the print dialog when showPrintDialog is set;
        ''' False when the dialog is cancelled.</summary>
        Public Function Print(ByVal showPrintDialog As Boolean, ByVal showPrintProgressDialog As Boolean, ByVal usePrintingThread As Boolean) As Boolean
            ' showPrintProgressDialog and usePrintingThread are ignored, so printing always runs
            ' on the calling thread with no progress dialog. The real Document.Print honours both
            ' arguments.
            If showPrintDialog Then
                Using d As New PrintDialog With {.Document = Printer, .AllowSomePages = Pages.Count > 1}
                    If d.ShowDialog() <> DialogResult.OK Then Return False
                End Using
            End If
            Printer.Print()
            Return True
        End Function

        ''' <summary>The font size (points) that fits every page into width x height inches.</summary>
        Friend Function FitSize(ByVal width As Double, ByVal height As Double) As Single
            Dim cols = 1, rows = 1
            For Each p In Pages
                Dim ls = p.Split({vbCrLf}, StringSplitOptions.None)
                rows = Math.Max(rows, ls.Length)
                For Each l In ls : cols = Math.Max(cols, ActiveReports.Section.TextWidth(l)) : Next
            Next
            Return CSng(Math.Min(width * 144 / cols, height * 72 / (rows * 1.2)))
        End Function

        Friend Shared Function MonoFont(ByVal size As Single) As Font
            Dim names = FontFamily.Families.Select(Function(f) f.Name).ToList()
            Dim n = {"MS Gothic", "ＭＳ ゴシック", "IPAGothic"}.FirstOrDefault(Function(x) names.Contains(x))
            Return If(n Is Nothing, New Font(FontFamily.GenericMonospace, size), New Font(n, size))
        End Function
    End Class

    Public Class Printer
        Inherits System.Drawing.Printing.PrintDocument
        Private ReadOnly mDoc As Document
        Private mPage As Integer

        Friend Sub New(ByVal doc As Document)
            mDoc = doc
            DefaultPageSettings.Landscape = True
        End Sub

        Public Property PrinterName As String
            Get
                Return PrinterSettings.PrinterName
            End Get
            Set(ByVal value As String)
                PrinterSettings.PrinterName = value
            End Set
        End Property

        Protected Overrides Sub OnBeginPrint(ByVal e As System.Drawing.Printing.PrintEventArgs)
            MyBase.OnBeginPrint(e)
            mPage = If(PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages, Math.Max(PrinterSettings.FromPage, 1), 1) - 1
        End Sub

        Protected Overrides Sub OnPrintPage(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            MyBase.OnPrintPage(e)
            Dim last = mDoc.Pages.Count
            If PrinterSettings.PrintRange = System.Drawing.Printing.PrintRange.SomePages Then last = Math.Min(last, PrinterSettings.ToPage)
            Dim r = e.MarginBounds
            If mPage < mDoc.Pages.Count Then
                e.Graphics.PageUnit = GraphicsUnit.Point
                Dim size = mDoc.FitSize(r.Width / 100, r.Height / 100), k As Single
                Using f = Document.MonoFont(size)
                    k = e.Graphics.MeasureString("MMMMMMMMMM", f).Width / (5 * size)
                End Using
                Using f = Document.MonoFont(size / k)
                    Dim y = r.Top * 0.72F
                    For Each l In mDoc.Pages(mPage).Split({vbCrLf}, StringSplitOptions.None)
                        e.Graphics.DrawString(l, f, Brushes.Black, r.Left * 0.72F, y)
                        y += size * 1.2F
                    Next
                End Using
            End If
            mPage += 1
            e.HasMorePages = mPage < last
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Viewer

    Public Enum ViewType
        Normal
    End Enum

    Public Class ReportViewer
        Friend Owner As Viewer
        ''' <summary>
        ''' CurrentPage, MultiplePageCols, MultiplePageRows and ViewType are plain fields that
        ''' nothing in this stub reads, so setting them changes nothing on screen. In the real
        ''' viewer they move to a page or rearrange the pages. Only Zoom has an effect here.
        ''' </summary>
        Public CurrentPage As Integer
        Public MultiplePageCols As Integer
        Public MultiplePageRows As Integer
        Public ViewType As ViewType
        Private mZoom As Single = 1

        Public Property Zoom As Single
            Get
                Return mZoom
            End Get
            Set(ByVal value As Single)
                mZoom = value
                Owner.ShowDocument()
            End Set
        End Property
    End Class

    Public Class TableOfContents
        ''' <summary>
        ''' Nothing reads Text or Width, and the stub viewer shows no table-of-contents pane. The
        ''' real viewer lists the document's bookmarks in such a pane.
        ''' </summary>
        Public Text As String
        Public Width As Integer
    End Class

    ''' <summary>Shows the document's pages as text below the toolbar; the control's Text is that
    ''' text. Key presses anywhere in it raise KeyDown.</summary>
    Public Class Viewer
        Inherits Control
        Private mDocument As Global.DataDynamics.ActiveReports.Document.Document
        Private ReadOnly mBox As New System.Windows.Forms.TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both, .Dock = DockStyle.Fill, .BackColor = Color.White}
        Public ReadOnly Property ReportViewer As New ReportViewer With {.Owner = Me}
        Public ReadOnly Property TableOfContents As New TableOfContents
        Public ReadOnly Property Toolbar As New Global.DataDynamics.ActiveReports.Toolbar.Toolbar
        Public Event ToolClick(ByVal sender As Object, ByVal e As Global.DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs)

        Public Sub New()
            Controls.Add(mBox)
            Controls.Add(Toolbar)
            AddHandler mBox.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Toolbar.KeyDown, Sub(s, e) OnKeyDown(e)
            AddHandler Toolbar.Clicked, Sub(b) RaiseEvent ToolClick(Me, New Global.DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs(b))
            ShowDocument()
        End Sub

        Public Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Get
                Return mDocument
            End Get
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                If mDocument IsNot Nothing Then RemoveHandler mDocument.Changed, AddressOf DocumentChanged
                mDocument = value
                If value IsNot Nothing Then AddHandler value.Changed, AddressOf DocumentChanged
                ShowDocument()
            End Set
        End Property

        Private Sub DocumentChanged(ByVal sender As Object, ByVal e As EventArgs)
            ShowDocument()
        End Sub

        Friend Sub ShowDocument()
            mBox.Font = Global.DataDynamics.ActiveReports.Document.Document.MonoFont(11 * ReportViewer.Zoom)
            Text = If(mDocument Is Nothing, "", String.Join(vbCrLf & New String("="c, 40) & vbCrLf, mDocument.Pages))
            mBox.Text = Text
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Toolbar

    Public Enum ButtonStyle
        PushButton
        ToggleButton
        Separator
    End Enum

    Public Class Button
        Public Caption As String = ""
        Public ToolTip As String = ""
        Public ImageIndex As Integer = -1
        Public ButtonStyle As ButtonStyle = ButtonStyle.PushButton
        Public Id As Integer
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public ReadOnly Tool As Button
        Public Sub New(ByVal tool As Button)
            Me.Tool = tool
        End Sub
    End Class

    ''' <summary>The toolbar's tools; Insert past the end adds at the end.</summary>
    Public Class ToolsCollection
        Inherits System.Collections.ObjectModel.Collection(Of Button)
        Friend Event Changed()
        Public Shadows Sub Insert(ByVal index As Integer, ByVal tool As Button)
            MyBase.Insert(Math.Min(index, Count), tool)
        End Sub
        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Button)
            MyBase.InsertItem(index, item)
            RaiseEvent Changed()
        End Sub
        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            MyBase.RemoveItem(index)
            RaiseEvent Changed()
        End Sub
    End Class

    ''' <summary>A tool strip showing Tools as buttons (Separator style as separators).</summary>
    Public Class Toolbar
        Inherits ToolStrip
        Public ReadOnly Property Tools As New ToolsCollection
        Friend Event Clicked(ByVal tool As Button)

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
            Dock = DockStyle.Top
            ' Only a table-of-contents, a print and a copy button are created here, and no button
            ' ever shows an image. The real toolbar also has find, zoom and page-navigation tools
            ' with icons.
            For Each c In {"目次", "", "印刷", "", "コピー"}
                Tools.Add(New Button With {.Caption = c, .ButtonStyle = If(c = "", ButtonStyle.Separator, ButtonStyle.PushButton)})
            Next
            AddHandler Tools.Changed, AddressOf ShowTools
            ShowTools()
        End Sub

        Private Sub ShowTools()
            Items.Clear()
            For Each b In Tools
                Dim t = b
                If b.ButtonStyle = ButtonStyle.Separator Then
                    Items.Add(New ToolStripSeparator)
                Else
                    Dim i = New ToolStripButton(b.Caption) With {.ToolTipText = b.ToolTip}
                    AddHandler i.Click, Sub() RaiseEvent Clicked(t)
                    Items.Add(i)
                End If
            Next
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf

    <Flags>
    Public Enum PdfPermissions
        None = 0
        AllowPrint = 4
        AllowModify = 8
        AllowCopy = 16
        AllowModifyAnnotations = 32
        AllowFillIn = 256
        AllowAccessibleReaders = 512
        AllowAssembly = 1024
    End Enum

    Public Class PdfSecurity
        ''' <summary>
        ''' Export never reads Security, so the file it writes carries no encryption or permission
        ''' settings. The real PdfExport applies these permissions to the PDF.
        ''' </summary>
        Public Permissions As PdfPermissions = CType(-1, PdfPermissions)
    End Class

    ''' <summary>Writes a document's pages as a PDF: one landscape A4 page per report page, the
    ''' text in the font HeiseiKakuGo-W5 (Adobe-Japan1, UniJIS-UCS2-H), which readers supply.</summary>
    Public Class PdfExport
        Inherits System.ComponentModel.Component
        Public ReadOnly Property Security As New PdfSecurity

        Public Sub Export(ByVal document As Global.DataDynamics.ActiveReports.Document.Document, ByVal filePath As String)
            Const W = 842, H = 595, M = 36
            Dim n = Math.Max(document.Pages.Count, 1)
            Dim size = Math.Round(document.FitSize((W - 2 * M) / 72, (H - 2 * M) / 72), 2)
            Dim objs As New List(Of String) From {
                "<< /Type /Catalog /Pages 2 0 R >>",
                "<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, n).Select(Function(i) (5 + 2 * i) & " 0 R")) & "] /Count " & n & " >>",
                "<< /Type /Font /Subtype /Type0 /BaseFont /HeiseiKakuGo-W5 /Encoding /UniJIS-UCS2-H /DescendantFonts [<< /Type /Font /Subtype /CIDFontType0 /BaseFont /HeiseiKakuGo-W5 " &
                "/CIDSystemInfo << /Registry (Adobe) /Ordering (Japan1) /Supplement 2 >> /FontDescriptor << /Type /FontDescriptor /FontName /HeiseiKakuGo-W5 /Flags 4 " &
                "/FontBBox [-92 -250 1010 922] /ItalicAngle 0 /Ascent 880 /Descent -120 /CapHeight 737 /StemV 114 >> /DW 1000 /W [1 95 500 231 632 500] >>] /ToUnicode 4 0 R >>"}
            ' ToUnicode: each code is its own UCS-2 value, one range per high byte in use.
            Dim his = document.Pages.SelectMany(Function(p) p).Select(Function(c) AscW(c) >> 8).Distinct().OrderBy(Function(x) x).ToList()
            Dim cmap As New System.Text.StringBuilder("/CIDInit /ProcSet findresource begin 12 dict begin begincmap /CIDSystemInfo << /Registry (Adobe) /Ordering (UCS) /Supplement 0 >> def /CMapName /Adobe-Identity-UCS def /CMapType 2 def 1 begincodespacerange <0000> <FFFF> endcodespacerange")
            For i = 0 To his.Count - 1 Step 100
                Dim part = his.Skip(i).Take(100).ToList()
                cmap.Append(" " & part.Count & " beginbfrange")
                For Each b In part : cmap.AppendFormat(" <{0:X2}00> <{0:X2}FF> <{0:X2}00>", b) : Next
                cmap.Append(" endbfrange")
            Next
            cmap.Append(" endcmap CMapName currentdict /CMap defineresource pop end end")
            objs.Add("<< /Length " & cmap.Length & " >>" & vbLf & "stream" & vbLf & cmap.ToString() & vbLf & "endstream")
            For i = 0 To n - 1
                Dim sb As New System.Text.StringBuilder
                sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /F1 {0} Tf {1} TL {2} {3} Td", size, Math.Round(size * 1.2, 2), M, H - M - size)
                If i < document.Pages.Count Then
                    For Each l In document.Pages(i).Split({vbCrLf}, StringSplitOptions.None)
                        sb.Append(" <")
                        For Each ch In l : sb.Append(AscW(ch).ToString("X4")) : Next
                        sb.Append("> Tj T*")
                    Next
                End If
                sb.Append(" ET")
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & W & " " & H & "] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (6 + 2 * i) & " 0 R >>")
                objs.Add("<< /Length " & sb.Length & " >>" & vbLf & "stream" & vbLf & sb.ToString() & vbLf & "endstream")
            Next
            Dim pdf As New System.Text.StringBuilder("%PDF-1.4" & vbLf)
            Dim offsets As New List(Of Integer)
            For i = 0 To objs.Count - 1
                offsets.Add(pdf.Length)
                pdf.Append(i + 1).Append(" 0 obj" & vbLf).Append(objs(i)).Append(vbLf & "endobj" & vbLf)
            Next
            Dim xref = pdf.Length
            pdf.Append("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
            For Each o In offsets : pdf.Append(o.ToString("D10") & " 00000 n " & vbLf) : Next
            pdf.Append("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
            IO.File.WriteAllText(filePath, pdf.ToString(), System.Text.Encoding.ASCII)
        End Sub
    End Class

End Namespace
