' Stand-in for the report engine DataDynamics.ActiveReports (a renderer, not rebuilt): it loads a
' layout, runs a report's events over its data, lays the sections out on pages, shows the pages in
' a viewer, prints them through System.Drawing.Printing and exports them to PDF (PdfSharpCore).
' Only what the program's report and report form use.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Reflection
Imports System.Xml
Imports PdfSharpCore.Drawing
Imports PdfSharpCore.Pdf

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    ''' <summary>A control of a section; positions and sizes in inches.</summary>
    Public MustInherit Class ARControl
        Public Property Name As String = ""
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single = 0.2F
        Public Property Visible As Boolean = True
        Public Property Text As String = ""
        ''' <summary>The report field whose value the control shows.</summary>
        Public Property DataField As String = ""
        Public Property FontSize As Single = 9
        Public Property Bold As Boolean
        Public Property Alignment As StringAlignment = StringAlignment.Near
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        ''' <summary>On a page-count box: the count runs with the pages instead of showing the total.</summary>
        Public Property SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Property Name As String = ""
        ''' <summary>
        ''' In this stub a section keeps this fixed height, whereas ActiveReports sections can also
        ''' grow or shrink with their contents through CanGrow and CanShrink.
        ''' </summary>
        Public Property Height As Single
        Public Property Visible As Boolean = True
        Public Property BackColor As Color = Color.Transparent
        ''' <summary>Group headers: the field whose change starts a new group.</summary>
        Public Property DataField As String = ""
        ''' <summary>Group headers: start each group on a new page.</summary>
        Public Property NewPage As Boolean
        ''' <summary>Group headers: print again at the top of each page the group runs onto.</summary>
        Public Property Repeat As Boolean
        Public ReadOnly Controls As New List(Of ARControl)
        ''' <summary>
        ''' This stub raises only Format, whereas ActiveReports sections also raise BeforePrint and
        ''' AfterPrint.
        ''' </summary>
        Public Event Format(sender As Object, e As EventArgs)
        Friend mlstBookmark As New List(Of String)

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class ReportHeader
        Inherits Section
    End Class
    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class
    Public Class ReportFooter
        Inherits Section
    End Class

    Public Class Detail
        Inherits Section

        ''' <summary>Adds an entry (parts split by "\") to the document's bookmarks at the record being placed.</summary>
        Public Sub AddBookmark(strText As String)
            mlstBookmark.Add(strText)
        End Sub
    End Class

    Public Class Field
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(strName As String)
            mdic(strName) = New Field
        End Sub

        Default Public ReadOnly Property Item(strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property

        Friend Function FncValues() As Dictionary(Of String, Object)
            Return mdic.ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.Value, StringComparer.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public Property EOF As Boolean
        End Class

        Public Event DataInitialize(sender As Object, e As EventArgs)
        Public Event FetchData(sender As Object, eArgs As FetchEventArgs)

        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Document.Document
        Private ReadOnly mlstSection As New List(Of Section)
        Private mpagNow As Document.Page
        Private msngY As Single
        Private mblnBody As Boolean
        Private mlstOpen As New List(Of Section)

        Public ReadOnly Property Sections(strName As String) As Section
            Get
                Return mlstSection.First(Function(sec) sec.Name = strName)
            End Get
        End Property

        ''' <summary>Loads the layout that type's assembly embeds under strResource.</summary>
        Public Sub LoadLayout(typ As Type, strResource As String)
            Dim xml As New XmlDocument
            Using stm As Stream = typ.Assembly.GetManifestResourceStream(strResource)
                xml.Load(stm)
            End Using
            Dim elmReport As XmlElement = xml.DocumentElement
            Document.PageWidth = CSng(elmReport.GetAttribute("PageWidth"))
            Document.PageHeight = CSng(elmReport.GetAttribute("PageHeight"))
            Document.Margin = CSng(elmReport.GetAttribute("Margin"))
            For Each elmSection As XmlElement In elmReport.ChildNodes.OfType(Of XmlElement)
                Dim sec As Section = CType(FncNew(elmSection.GetAttribute("Type")), Section)
                subSet(sec, elmSection)
                For Each elmControl As XmlElement In elmSection.ChildNodes.OfType(Of XmlElement)
                    Dim ctl As ARControl = CType(FncNew(elmControl.Name), ARControl)
                    subSet(ctl, elmControl)
                    sec.Controls.Add(ctl)
                Next
                mlstSection.Add(sec)
            Next
        End Sub

        Private Shared Function FncNew(strType As String) As Object
            Return Activator.CreateInstance(Type.GetType("DataDynamics.ActiveReports." & strType, True))
        End Function

        Private Shared Sub subSet(obj As Object, elm As XmlElement)
            For Each att As XmlAttribute In elm.Attributes
                If att.Name = "Type" Then Continue For
                Dim prp As PropertyInfo = obj.GetType.GetProperty(att.Name)
                prp.SetValue(obj, If(prp.PropertyType.IsEnum, [Enum].Parse(prp.PropertyType, att.Value),
                                     Convert.ChangeType(att.Value, prp.PropertyType, Globalization.CultureInfo.InvariantCulture)))
            Next
        End Sub

        ''' <summary>
        ''' Raises DataInitialize, then FetchData until EOF, and lays each record out: group footers
        ''' and headers where a group's field changes, then the detail, each after its Format.
        ''' </summary>
        Public Sub Run()
            Dim lstHeader As List(Of Section) = mlstSection.Where(Function(sec) TypeOf sec Is GroupHeader).ToList
            Dim lstFooter As List(Of Section) = mlstSection.Where(Function(sec) TypeOf sec Is GroupFooter).Reverse.ToList
            Dim dicPrev As Dictionary(Of String, Object) = Nothing
            Document.Pages.Clear()
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            subNewPage()
            subPlace(FncSection(Of ReportHeader), Nothing)
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                Dim dicNow As Dictionary(Of String, Object) = Fields.FncValues
                Dim intLevel As Integer = lstHeader.Count
                For intG As Integer = 0 To lstHeader.Count - 1
                    If dicPrev Is Nothing OrElse Not Equals(dicNow(lstHeader(intG).DataField), dicPrev(lstHeader(intG).DataField)) Then
                        intLevel = intG
                        Exit For
                    End If
                Next
                If dicPrev IsNot Nothing Then subClose(lstFooter, intLevel, dicPrev)
                For intG As Integer = intLevel To lstHeader.Count - 1
                    If lstHeader(intG).NewPage AndAlso mblnBody Then subNewPage()
                    subPlace(lstHeader(intG), dicNow)
                    mlstOpen.Add(lstHeader(intG))
                Next
                subPlace(FncSection(Of Detail), dicNow)
                dicPrev = dicNow
            Loop
            If dicPrev IsNot Nothing Then subClose(lstFooter, 0, dicPrev)
            subPlace(FncSection(Of ReportFooter), Nothing)
            subPageEnd()
            For intP As Integer = 0 To Document.Pages.Count - 1
                For Each itm As Document.PageItem In Document.Pages(intP).Items
                    If itm.PageNumber Then itm.Text = (intP + 1).ToString
                    If itm.PageCount Then itm.Text = Document.Pages.Count.ToString
                Next
            Next
        End Sub

        Private Function FncSection(Of T As Section)() As Section
            Return mlstSection.OfType(Of T).FirstOrDefault
        End Function

        Private Sub subClose(lstFooter As List(Of Section), intLevel As Integer, dicPrev As Dictionary(Of String, Object))
            For intG As Integer = lstFooter.Count - 1 To intLevel Step -1
                subPlace(lstFooter(intG), dicPrev)
                mlstOpen.RemoveAt(mlstOpen.Count - 1)
            Next
        End Sub

        Private Sub subNewPage()
            If mpagNow IsNot Nothing Then subPageEnd()
            mpagNow = New Document.Page
            Document.Pages.Add(mpagNow)
            msngY = Document.Margin
            mblnBody = False
            subDraw(FncSection(Of PageHeader))
            For Each sec As Section In mlstOpen.Where(Function(s) s.Repeat)
                subDraw(sec)
            Next
        End Sub

        Private Sub subPageEnd()
            msngY = Document.PageHeight - Document.Margin - If(FncSection(Of PageFooter)?.Height, 0)
            subDraw(FncSection(Of PageFooter))
        End Sub

        ''' <summary>Binds the section's controls to the record, raises Format and places it.</summary>
        Private Sub subPlace(sec As Section, dicValues As Dictionary(Of String, Object))
            If sec Is Nothing Then Exit Sub
            For Each ctl As ARControl In sec.Controls.Where(Function(c) c.DataField <> "" AndAlso dicValues IsNot Nothing)
                Dim obj As Object = Nothing
                If dicValues.TryGetValue(ctl.DataField, obj) Then ctl.Text = If(obj Is Nothing OrElse IsDBNull(obj), "", obj.ToString)
            Next
            sec.mlstBookmark.Clear()
            sec.subFormat()
            If Not sec.Visible Then Exit Sub
            Dim sngBottom As Single = Document.PageHeight - Document.Margin - If(FncSection(Of PageFooter)?.Height, 0)
            If msngY + sec.Height > sngBottom AndAlso mblnBody Then subNewPage()
            For Each strMark As String In sec.mlstBookmark
                If Document.Bookmarks.Count = 0 OrElse Document.Bookmarks.Last.Key <> strMark Then
                    Document.Bookmarks.Add(New KeyValuePair(Of String, Integer)(strMark, Document.Pages.Count - 1))
                End If
            Next
            subDraw(sec)
            mblnBody = mblnBody OrElse sec.Height > 0
        End Sub

        Private Sub subDraw(sec As Section)
            If sec Is Nothing OrElse Not sec.Visible Then Exit Sub
            If sec.BackColor.A > 0 AndAlso sec.Height > 0 Then
                mpagNow.Items.Add(New Document.PageItem With {.Kind = 2, .X = Document.Margin, .Y = msngY, .Color = sec.BackColor,
                                                             .W = Document.PageWidth - Document.Margin * 2, .H = sec.Height})
            End If
            For Each ctl As ARControl In sec.Controls.Where(Function(c) c.Visible)
                Dim itm As New Document.PageItem With {.Kind = If(TypeOf ctl Is Line, 1, 0), .X = Document.Margin + ctl.Left, .Y = msngY + ctl.Top,
                                                       .W = ctl.Width, .H = ctl.Height, .Text = ctl.Text, .FontSize = ctl.FontSize,
                                                       .Bold = ctl.Bold, .Alignment = ctl.Alignment, .Color = Color.Black}
                If TypeOf ctl Is TextBox Then
                    itm.PageNumber = ctl.DataField = "=PageNumber" OrElse (ctl.DataField = "=PageCount" AndAlso CType(ctl, TextBox).SummaryRunning <> SummaryRunning.None)
                    itm.PageCount = ctl.DataField = "=PageCount" AndAlso Not itm.PageNumber
                End If
                mpagNow.Items.Add(itm)
            Next
            msngY += sec.Height
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>A text (0), line (1) or filled box (2) on a page, in inches.</summary>
    Public Class PageItem
        Public Kind As Integer
        Public X, Y, W, H As Single
        Public Text As String
        Public FontSize As Single
        Public Bold As Boolean
        Public Alignment As StringAlignment
        Public Color As Color
        Public PageNumber, PageCount As Boolean
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of PageItem)
    End Class

    ''' <summary>The pages of a run report; it draws, prints and exports them.</summary>
    Public Class Document
        Public Const FontName As String = "IPAGothic"
        Public PageWidth As Single = 11.69F
        Public PageHeight As Single = 8.27F
        Public Margin As Single = 0.4F
        Public ReadOnly Pages As New List(Of Page)
        ''' <summary>Bookmark texts with the index of their page.</summary>
        Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of String, Integer))

        ''' <summary>Draws page intPage on g, whose page unit is 1 / sngDpi inch; fonts go in points.</summary>
        Public Sub DrawPage(g As Graphics, intPage As Integer, sngDpi As Single)
            For Each itm As PageItem In Pages(intPage).Items
                Dim rct As New RectangleF(itm.X * sngDpi, itm.Y * sngDpi, itm.W * sngDpi, itm.H * sngDpi)
                Select Case itm.Kind
                    Case 0
                        ' Text is drawn in the single FontName face, taking only size and boldness
                        ' from the control, whereas each ActiveReports control carries a full Font
                        ' of its own.
                        Using fnt As New Font(FontName, itm.FontSize, If(itm.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Point),
                              fmt As New StringFormat With {.Alignment = itm.Alignment, .LineAlignment = StringAlignment.Center, .FormatFlags = StringFormatFlags.NoWrap}
                            g.DrawString(itm.Text, fnt, Brushes.Black, rct, fmt)
                        End Using
                    Case 1
                        ' Lines are always black and one pen wide in this stub, whereas an
                        ' ActiveReports Line has its own LineColor and LineWeight.
                        g.DrawLine(Pens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                    Case 2
                        Using brs As New SolidBrush(itm.Color)
                            g.FillRectangle(brs, rct)
                        End Using
                End Select
            Next
        End Sub

        ''' <summary>Prints every page to the printer named (the default printer when empty).</summary>
        Public Sub Print(strPrinter As String)
            Dim intPage As Integer = 0
            Using doc As New PrintDocument
                If Not String.IsNullOrEmpty(strPrinter) Then doc.PrinterSettings.PrinterName = strPrinter
                ' the layout's own size across, since Mono's Landscape flag makes CUPS turn pages after the first
                doc.DefaultPageSettings.PaperSize = New PaperSize("Layout", CInt(PageWidth * 100), CInt(PageHeight * 100))
                doc.OriginAtMargins = False
                AddHandler doc.PrintPage, Sub(sender As Object, e As PrintPageEventArgs)
                                              e.Graphics.PageUnit = GraphicsUnit.Point
                                              DrawPage(e.Graphics, intPage, 72)
                                              intPage += 1
                                              e.HasMorePages = intPage < Pages.Count
                                          End Sub
                doc.Print()
            End Using
        End Sub

        ''' <summary>Writes every page into a PDF file.</summary>
        Public Sub ExportPdf(strFile As String)
            Using pdf As New PdfDocument
                For Each pag As Page In Pages
                    Dim pdfPage As PdfPage = pdf.AddPage()
                    pdfPage.Width = XUnit.FromInch(PageWidth)
                    pdfPage.Height = XUnit.FromInch(PageHeight)
                    Using g As XGraphics = XGraphics.FromPdfPage(pdfPage)
                        For Each itm As PageItem In pag.Items
                            Dim rct As New XRect(itm.X * 72, itm.Y * 72, itm.W * 72, itm.H * 72)
                            Select Case itm.Kind
                                Case 0
                                    Dim fnt As New XFont(FontName, itm.FontSize, If(itm.Bold, XFontStyle.Bold, XFontStyle.Regular), New XPdfFontOptions(PdfFontEncoding.Unicode))
                                    Dim fmt As New XStringFormat With {.LineAlignment = XLineAlignment.Center,
                                                                       .Alignment = CType(itm.Alignment, XStringAlignment)}
                                    g.DrawString(itm.Text, fnt, XBrushes.Black, rct, fmt)
                                Case 1
                                    g.DrawLine(XPens.Black, rct.Left, rct.Top, rct.Right, rct.Bottom)
                                Case 2
                                    g.DrawRectangle(New XSolidBrush(XColor.FromArgb(itm.Color.ToArgb)), rct)
                            End Select
                        Next
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Viewer

    ''' <summary>Shows a document a page at a time, with its bookmarks beside it.</summary>
    Public Class Viewer
        Inherits UserControl

        Private mdoc As Document.Document
        Private mintPage As Integer
        Private ReadOnly mpicPage As New PictureBox With {.SizeMode = PictureBoxSizeMode.AutoSize, .BackColor = Color.White}
        Private ReadOnly mpnlPage As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Gray}
        Private ReadOnly mlstMark As New ListBox With {.Dock = DockStyle.Left, .Width = 260}
        Private ReadOnly mlblPage As New System.Windows.Forms.Label With {.AutoSize = True, .Location = New Point(180, 10)}

        Public Sub New()
            Dim pnlBar As New Panel With {.Dock = DockStyle.Top, .Height = 36}
            Dim btnPrev As New Button With {.Text = "前頁", .Location = New Point(4, 4)}
            Dim btnNext As New Button With {.Text = "次頁", .Location = New Point(88, 4)}
            AddHandler btnPrev.Click, Sub() subShow(mintPage - 1)
            AddHandler btnNext.Click, Sub() subShow(mintPage + 1)
            AddHandler mlstMark.SelectedIndexChanged, Sub() If mlstMark.SelectedIndex >= 0 Then subShow(mdoc.Bookmarks(mlstMark.SelectedIndex).Value)
            pnlBar.Controls.AddRange(New Control() {btnPrev, btnNext, mlblPage})
            mpnlPage.Controls.Add(mpicPage)
            Controls.Add(mpnlPage)
            Controls.Add(mlstMark)
            Controls.Add(pnlBar)
        End Sub

        Public Property Document As Document.Document
            Get
                Return mdoc
            End Get
            Set(value As Document.Document)
                mdoc = value
                mlstMark.Items.Clear()
                For Each kv In mdoc.Bookmarks
                    ' Bookmarks appear as a flat list, with each "\" level turned into a space,
                    ' whereas the ActiveReports viewer builds a nested table of contents from
                    ' those levels.
                    mlstMark.Items.Add(kv.Key.Replace("\", " "))
                Next
                subShow(0)
            End Set
        End Property

        Private Sub subShow(intPage As Integer)
            If mdoc Is Nothing OrElse intPage < 0 OrElse intPage >= mdoc.Pages.Count Then Exit Sub
            mintPage = intPage
            ' Pages are rendered at a fixed 96 dpi with no zoom, unlike the ActiveReports viewer,
            ' which can zoom.
            Dim bmp As New Bitmap(CInt(mdoc.PageWidth * 96), CInt(mdoc.PageHeight * 96))
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                mdoc.DrawPage(g, intPage, 96)
            End Using
            mpicPage.Image?.Dispose()
            mpicPage.Image = bmp
            mlblPage.Text = String.Format("{0} / {1}", intPage + 1, mdoc.Pages.Count)
        End Sub
    End Class

End Namespace
