' Stand-in for the ActiveReports report base class: loads the XML layout (.rpx), takes the
' records from the DataInitialize/FetchData events and lays the sections out into pages.
Namespace DataDynamics.ActiveReports

    Public Class Field
        Public Property Name As String
        Public Property Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly _items As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Function Add(ByVal name As String) As Field
            Dim f As Field = Nothing
            If Not _items.TryGetValue(name, f) Then
                f = New Field With {.Name = name}
                _items.Add(name, f)
            End If
            Return f
        End Function

        ' An unknown name is added on first use.
        Default Public ReadOnly Property Item(ByVal name As String) As Field
            Get
                Return Add(name)
            End Get
        End Property

        Public Function Contains(ByVal name As String) As Boolean
            Return _items.ContainsKey(name)
        End Function

        Friend Function Snapshot() As Dictionary(Of String, Object)
            Return _items.ToDictionary(Function(p) p.Key, Function(p) p.Value.Value, StringComparer.OrdinalIgnoreCase)
        End Function

        Friend Sub Restore(ByVal values As Dictionary(Of String, Object))
            If values Is Nothing Then Return
            For Each p In values
                Add(p.Key).Value = p.Value
            Next
        End Sub
    End Class

    Public Class ActiveReport

        Public Class FetchEventArgs
            Inherits EventArgs
            ' True (the default) ends the data; set False when a record was supplied.
            Public Property EOF As Boolean = True
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document

        ' Page setup in points; the layout's Report element may change it. Default A4 landscape.
        Public Property PageWidth As Single = 842
        Public Property PageHeight As Single = 595
        Public Property MarginLeft As Single = 28
        Public Property MarginTop As Single = 20
        Public Property MarginRight As Single = 28
        Public Property MarginBottom As Single = 20

#Region " Layout "
        ' Reads the layout XML from t.Assembly's manifest resource and builds sections and controls.
        Public Sub LoadLayout(ByVal t As Type, ByVal resourceName As String)
            Using s = t.Assembly.GetManifestResourceStream(resourceName)
                If s Is Nothing Then Throw New ArgumentException("Layout resource not found: " & resourceName)
                Dim x As New XmlDocument
                x.Load(s)
                LoadLayout(x.DocumentElement)
            End Using
        End Sub

        Private Sub LoadLayout(ByVal root As XmlElement)
            PageWidth = Num(root, "PageWidth", PageWidth)
            PageHeight = Num(root, "PageHeight", PageHeight)
            MarginLeft = Num(root, "MarginLeft", MarginLeft)
            MarginTop = Num(root, "MarginTop", MarginTop)
            MarginRight = Num(root, "MarginRight", MarginRight)
            MarginBottom = Num(root, "MarginBottom", MarginBottom)
            Dim fontSize = Num(root, "FontSize", 9)
            Sections.Clear()
            For Each se As XmlElement In root.SelectNodes("Section")
                Dim sec As Section
                Select Case se.GetAttribute("Type")
                    Case "ReportHeader" : sec = New ReportHeader
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader"
                        Dim gh As New GroupHeader
                        gh.DataField = se.GetAttribute("DataField")
                        gh.RepeatStyle = Enm(se, "RepeatStyle", RepeatStyle.None)
                        sec = gh
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    Case "ReportFooter" : sec = New ReportFooter
                    Case Else : Throw New FormatException("Unknown section type " & se.GetAttribute("Type"))
                End Select
                sec.Name = se.GetAttribute("Name")
                sec.Height = Num(se, "Height", 0)
                sec.Visible = Num(se, "Visible", 1) <> 0
                sec.NewPage = Enm(se, "NewPage", NewPage.None)
                If se.HasAttribute("BackColor") Then sec.BackColor = Color.FromName(se.GetAttribute("BackColor"))
                For Each ce As XmlElement In se.ChildNodes.OfType(Of XmlElement)()
                    sec.Controls.Add(MakeControl(ce, fontSize))
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Shared Function MakeControl(ByVal ce As XmlElement, ByVal fontSize As Single) As ReportControl
            Dim c As ReportControl
            Select Case ce.Name
                Case "Label" : c = New Label
                Case "TextBox"
                    Dim tb As New TextBox
                    tb.OutputFormat = ce.GetAttribute("OutputFormat")
                    tb.SummaryType = Enm(ce, "SummaryType", SummaryType.None)
                    tb.SummaryGroup = ce.GetAttribute("SummaryGroup")
                    c = tb
                Case "Line"
                    Dim ln As New Line
                    ln.X1 = Num(ce, "X1", 0) : ln.Y1 = Num(ce, "Y1", 0)
                    ln.X2 = Num(ce, "X2", 0) : ln.Y2 = Num(ce, "Y2", 0)
                    ln.LineWeight = Num(ce, "LineWeight", 1)
                    c = ln
                Case Else : Throw New FormatException("Unknown control " & ce.Name)
            End Select
            c.Name = ce.GetAttribute("Name")
            ' Positions and sizes are used as given and added to point-based margins, so layout
            ' values are points here, whereas ActiveReports measures section and control sizes in
            ' inches.
            c.Left = Num(ce, "Left", 0) : c.Top = Num(ce, "Top", 0)
            c.Width = Num(ce, "Width", 0) : c.Height = Num(ce, "Height", 0)
            c.Visible = Num(ce, "Visible", 1) <> 0
            c.DataField = ce.GetAttribute("DataField")
            Dim t = TryCast(c, TextControl)
            If t IsNot Nothing Then
                t.Text = ce.GetAttribute("Text")
                t.Alignment = Enm(ce, "Align", TextAlignment.Left)
                t.FontSize = Num(ce, "FontSize", fontSize)
                t.Bold = Num(ce, "Bold", 0) <> 0
            End If
            Return c
        End Function

        Private Shared Function Num(ByVal e As XmlElement, ByVal name As String, ByVal def As Single) As Single
            If Not e.HasAttribute(name) Then Return def
            Return Single.Parse(e.GetAttribute(name), Globalization.CultureInfo.InvariantCulture)
        End Function

        Private Shared Function Enm(Of T As Structure)(ByVal e As XmlElement, ByVal name As String, ByVal def As T) As T
            If Not e.HasAttribute(name) Then Return def
            Return DirectCast([Enum].Parse(GetType(T), e.GetAttribute(name), True), T)
        End Function
#End Region

#Region " Engine "
        Private _heads As List(Of GroupHeader)
        Private _foots As List(Of GroupFooter)
        Private _pageHeader As PageHeader
        Private _pageFooter As PageFooter
        Private _keys() As String
        Private _open As Integer            ' number of group headers currently open (outer first)
        Private _sums As Dictionary(Of TextBox, Decimal)
        Private _page As Page
        Private _y As Single
        Private _hasBody As Boolean
        Private _pendingBreak As Boolean
        Private _noData As Boolean

        ' Runs the report: fetches every record and lays the sections out into Document.
        Public Sub Run()
            Document.Pages.Clear()
            Document.Bookmarks.Clear()
            _heads = Sections.OfType(Of GroupHeader)().ToList()
            _foots = Sections.OfType(Of GroupFooter)().ToList()
            _pageHeader = Sections.OfType(Of PageHeader)().FirstOrDefault()
            _pageFooter = Sections.OfType(Of PageFooter)().FirstOrDefault()
            ReDim _keys(_heads.Count - 1)
            _sums = New Dictionary(Of TextBox, Decimal)
            For Each tb In SummaryBoxes()
                _sums(tb) = 0
            Next
            _open = 0 : _page = Nothing : _pendingBreak = False : _noData = False

            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim prev As Dictionary(Of String, Object) = Nothing
            Do
                Dim ea As New FetchEventArgs
                RaiseEvent FetchData(Me, ea)
                If ea.EOF Then Exit Do
                Dim cur = Fields.Snapshot()
                If prev Is Nothing Then
                    StartReport()
                    OpenGroups(0)
                Else
                    Dim k = -1
                    For j = 0 To _heads.Count - 1
                        If _heads(j).DataField <> "" AndAlso GroupKey(_heads(j)) <> _keys(j) Then k = j : Exit For
                    Next
                    If k >= 0 Then
                        ' Footers of the ending groups show the previous record's values.
                        Fields.Restore(prev)
                        CloseGroups(k)
                        Fields.Restore(cur)
                        OpenGroups(k)
                    End If
                End If
                For Each tb In _sums.Keys.ToList()
                    _sums(tb) += ParseNumber(Fields(tb.DataField).Value)
                Next
                PrintSection(Sections.OfType(Of Detail)().FirstOrDefault())
                prev = cur
            Loop

            If prev Is Nothing Then
                ' No records: only the groups that span the whole report print.
                _noData = True
                StartReport()
                OpenGroups(0)
            Else
                Fields.Restore(prev)
            End If
            CloseGroups(0)
            PrintSection(Sections.OfType(Of ReportFooter)().FirstOrDefault())
            PrintPageFooter()

            Dim count = Document.Pages.Count
            For i = 0 To count - 1
                For Each it In Document.Pages(i).Items
                    If it.PageField = SummaryType.PageNumber Then it.Text = FormatValue(i + 1, it.PageFormat)
                    If it.PageField = SummaryType.PageCount Then it.Text = FormatValue(count, it.PageFormat)
                Next
            Next
        End Sub

        Private Function SummaryBoxes() As IEnumerable(Of TextBox)
            Return From s In Sections From tb In s.Controls.OfType(Of TextBox)()
                   Where (tb.SummaryType = SummaryType.SubTotal OrElse tb.SummaryType = SummaryType.GrandTotal) AndAlso tb.DataField <> ""
                   Select tb
        End Function

        Private Function GroupKey(ByVal h As GroupHeader) As String
            If h.DataField = "" Then Return ""
            Return Convert.ToString(Fields(h.DataField).Value)
        End Function

        Private Sub StartReport()
            NewPageStart()
            PrintSection(Sections.OfType(Of ReportHeader)().FirstOrDefault())
        End Sub

        Private Sub OpenGroups(ByVal k As Integer)
            For j = k To _heads.Count - 1
                _keys(j) = GroupKey(_heads(j))
                If Not (_noData AndAlso _heads(j).DataField <> "") Then PrintSection(_heads(j))
                _open = j + 1
            Next
        End Sub

        ' Prints the footers of groups k and inner (inner first); footer j mirrors header j.
        Private Sub CloseGroups(ByVal k As Integer)
            For j = _heads.Count - 1 To k Step -1
                Dim fi = _heads.Count - 1 - j
                If fi < _foots.Count AndAlso Not (_noData AndAlso _heads(j).DataField <> "") Then PrintSection(_foots(fi))
                For Each tb In _sums.Keys.ToList()
                    If tb.SummaryType = SummaryType.SubTotal AndAlso String.Equals(tb.SummaryGroup, _heads(j).Name, StringComparison.OrdinalIgnoreCase) Then _sums(tb) = 0
                Next
                _open = j
            Next
        End Sub

        Private Sub PrintSection(ByVal s As Section)
            If s Is Nothing Then Return
            Bind(s)
            s.RaiseFormat()
            If Not s.Visible Then
                AddBookmarks(s)
                Return
            End If
            Dim before = s.NewPage = NewPage.Before OrElse s.NewPage = NewPage.BeforeAfter
            If _pendingBreak OrElse (_hasBody AndAlso (before OrElse _y + s.Height > BodyBottom())) Then
                _pendingBreak = False
                PrintPageFooter()
                NewPageStart()
            End If
            Place(s)
            _hasBody = True
            If s.NewPage = NewPage.After OrElse s.NewPage = NewPage.BeforeAfter Then _pendingBreak = True
        End Sub

        Private Function BodyBottom() As Single
            Dim b = PageHeight - MarginBottom
            If _pageFooter IsNot Nothing AndAlso _pageFooter.Visible Then b -= _pageFooter.Height
            Return b
        End Function

        ' New page: page header, then the open group headers that repeat on every page.
        Private Sub NewPageStart()
            _page = New Page With {.Width = PageWidth, .Height = PageHeight}
            Document.Pages.Add(_page)
            _y = MarginTop
            _hasBody = False
            PlaceDirect(_pageHeader)
            For j = 0 To _open - 1
                If _heads(j).RepeatStyle = RepeatStyle.OnPage Then PlaceDirect(_heads(j))
            Next
        End Sub

        Private Sub PrintPageFooter()
            If _page Is Nothing OrElse _pageFooter Is Nothing Then Return
            _y = PageHeight - MarginBottom - _pageFooter.Height
            PlaceDirect(_pageFooter)
        End Sub

        Private Sub PlaceDirect(ByVal s As Section)
            If s Is Nothing Then Return
            Bind(s)
            s.RaiseFormat()
            If s.Visible Then Place(s) Else AddBookmarks(s)
        End Sub

        ' Fills bound controls and summaries of the section before its Format event.
        Private Sub Bind(ByVal s As Section)
            For Each c In s.Controls.OfType(Of TextControl)()
                Dim tb = TryCast(c, TextBox)
                Dim fmt = If(tb Is Nothing, "", tb.OutputFormat)
                If tb IsNot Nothing AndAlso _sums.ContainsKey(tb) Then
                    tb.Text = FormatValue(_sums(tb), fmt)
                ElseIf c.DataField <> "" AndAlso Fields.Contains(c.DataField) Then
                    c.Text = FormatValue(Fields(c.DataField).Value, fmt)
                End If
            Next
        End Sub

        ' Copies the section's visible controls and fill onto the current page at _y.
        Private Sub Place(ByVal s As Section)
            AddBookmarks(s)
            Dim x0 = MarginLeft, y0 = _y
            If Not s.BackColor.IsEmpty AndAlso s.BackColor.A > 0 Then
                _page.Items.Add(New PageItem With {.Kind = PageItemKind.Fill, .X = x0, .Y = y0,
                    .Width = PageWidth - MarginLeft - MarginRight, .Height = s.Height, .Color = s.BackColor})
            End If
            For Each c In s.Controls
                If Not c.Visible Then Continue For
                Dim ln = TryCast(c, Line)
                If ln IsNot Nothing Then
                    _page.Items.Add(New PageItem With {.Kind = PageItemKind.Line, .X = x0 + ln.X1, .Y = y0 + ln.Y1,
                        .X2 = x0 + ln.X2, .Y2 = y0 + ln.Y2, .LineWeight = ln.LineWeight})
                    Continue For
                End If
                Dim t = DirectCast(c, TextControl)
                Dim it As New PageItem With {.Kind = PageItemKind.Text, .X = x0 + t.Left, .Y = y0 + t.Top,
                    .Width = t.Width, .Height = t.Height, .Text = If(t.Text, ""), .Alignment = t.Alignment,
                    .FontSize = t.FontSize, .Bold = t.Bold}
                Dim tb = TryCast(c, TextBox)
                If tb IsNot Nothing AndAlso (tb.SummaryType = SummaryType.PageNumber OrElse tb.SummaryType = SummaryType.PageCount) Then
                    it.PageField = tb.SummaryType
                    it.PageFormat = tb.OutputFormat
                ElseIf it.Text = "" Then
                    Continue For
                End If
                _page.Items.Add(it)
            Next
            _y += s.Height
        End Sub

        Private Sub AddBookmarks(ByVal s As Section)
            For Each b In s.PendingBookmarks
                Document.Bookmarks.Add(New Bookmark With {.Text = b, .PageNumber = Math.Max(1, Document.Pages.Count)})
            Next
            s.PendingBookmarks.Clear()
        End Sub

        Private Shared Function ParseNumber(ByVal v As Object) As Decimal
            If v Is Nothing OrElse IsDBNull(v) Then Return 0
            Dim d As Decimal
            Dim s = Convert.ToString(v, Globalization.CultureInfo.InvariantCulture).Replace(",", "").Trim()
            If Decimal.TryParse(s, Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return d
            Return 0
        End Function

        ' String of the value; with a format, numbers (also numeric strings) and dates use VB Format.
        Private Shared Function FormatValue(ByVal v As Object, ByVal fmt As String) As String
            If v Is Nothing OrElse IsDBNull(v) Then Return ""
            If String.IsNullOrEmpty(fmt) Then Return Convert.ToString(v)
            If TypeOf v Is String Then
                Dim s = DirectCast(v, String)
                If s.Trim() = "" Then Return s
                Dim d As Decimal
                If Decimal.TryParse(s.Replace(",", ""), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, d) Then Return Strings.Format(d, fmt)
                Return s
            End If
            Return Strings.Format(v, fmt)
        End Function
#End Region

    End Class

End Namespace
