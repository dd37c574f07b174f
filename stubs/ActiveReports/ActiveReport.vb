' A plain stand-in for the DataDynamics ActiveReports report engine, which can't be had here.
' It reads a layout resource of its own plain form (sections holding Label, TextBox and Line
' elements, sizes in inches), runs the report record by record and lays the sections out on
' pages that Document draws with GDI+.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        All
    End Enum

    Public Class ARControl
        Public Name As String = ""
        Public Text As String = ""
        Public Visible As Boolean = True
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        Public DataField As String = ""
        Public FontSize As Single = 8
        Public Bold As Boolean
        Public Alignment As StringAlignment = StringAlignment.Near
    End Class

    Public Class Label
        Inherits ARControl
    End Class

    Public Class TextBox
        Inherits ARControl
        ''' <summary>A page-number box shows the page number, or with All the page count.</summary>
        Public PageNumber As Boolean
        Public SummaryRunning As SummaryRunning = SummaryRunning.None
    End Class

    Public Class Line
        Inherits ARControl
    End Class

    Public Class Section
        Public Name As String = ""
        Public ReadOnly Controls As New List(Of ARControl)
        Public Height As Single
        Public Visible As Boolean = True
        Public BackColor As Color = Color.Transparent
        Public DataField As String = ""
        ''' <summary>
        ''' In this stub NewPage is a flag that only breaks before the header, whereas in
        ''' ActiveReports NewPage is a value that can also break after it.
        ''' </summary>
        Public NewPage As Boolean
        Friend Report As ActiveReport
        Public Event Format As EventHandler

        Friend Sub RaiseFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub

        Public Sub AddBookmark(ByVal strText As String)
            Report.Document.Bookmarks.Add(strText)
        End Sub
    End Class

    Public Class PageHeader
        Inherits Section
    End Class
    Public Class GroupHeader
        Inherits Section
    End Class
    Public Class Detail
        Inherits Section
    End Class
    Public Class GroupFooter
        Inherits Section
    End Class
    Public Class PageFooter
        Inherits Section
    End Class

    Public Class Field
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)

        Public Sub Add(ByVal strName As String)
            mdic(strName) = New Field
        End Sub

        Default Public ReadOnly Property Item(ByVal strName As String) As Field
            Get
                Return mdic(strName)
            End Get
        End Property

        Friend Function Text(ByVal strName As String) As String
            If Not mdic.ContainsKey(strName) OrElse mdic(strName).Value Is Nothing Then Return ""
            Return CStr(mdic(strName).Value)
        End Function
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean
        End Class

        Public Event DataInitialize As EventHandler
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Global.DataDynamics.ActiveReports.Document.Document
        Private ReadOnly mSections As New List(Of Section)
        Private mPage As Global.DataDynamics.ActiveReports.Document.Page
        Private msngY As Single

        Public Function Sections(ByVal strName As String) As Section
            Return mSections.Find(Function(s) s.Name = strName)
        End Function

        ''' <summary>Reads the layout resource of that name from the assembly of the type.</summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strName As String)
            Dim xml As New Xml.XmlDocument
            Using st = typ.Assembly.GetManifestResourceStream(strName)
                xml.Load(st)
            End Using
            Dim root = xml.DocumentElement
            Document.PageWidth = Num(root, "PageWidth", 11.69)
            Document.PageHeight = Num(root, "PageHeight", 8.27)
            Document.Margin = Num(root, "Margin", 0.3)
            Document.FontName = root.GetAttribute("FontName")
            For Each xs As Xml.XmlElement In root.ChildNodes.OfType(Of Xml.XmlElement)()
                Dim sec As Section
                Select Case xs.Name
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    ' Every other element, including a report header or footer, becomes a page
                    ' footer in this stub, while ActiveReports places report headers and footers
                    ' once, at the start and end.
                    Case Else : sec = New PageFooter
                End Select
                sec.Report = Me
                sec.Name = xs.GetAttribute("Name")
                sec.Height = Num(xs, "Height", 0)
                sec.DataField = xs.GetAttribute("DataField")
                sec.NewPage = xs.GetAttribute("NewPage") = "True"
                For Each xc As Xml.XmlElement In xs.ChildNodes.OfType(Of Xml.XmlElement)()
                    Dim ctl As ARControl
                    Select Case xc.Name
                        Case "TextBox" : ctl = New TextBox With {.PageNumber = xc.GetAttribute("PageNumber") = "True"}
                        Case "Line" : ctl = New Line
                        Case Else : ctl = New Label
                    End Select
                    ctl.Name = xc.GetAttribute("Name")
                    ctl.Text = xc.GetAttribute("Text")
                    ctl.DataField = xc.GetAttribute("DataField")
                    ctl.Visible = xc.GetAttribute("Visible") <> "False"
                    ctl.Bold = xc.GetAttribute("Bold") = "True"
                    ctl.Left = Num(xc, "Left", 0)
                    ctl.Top = Num(xc, "Top", 0)
                    ctl.Width = Num(xc, "Width", 0)
                    ctl.Height = Num(xc, "Height", 0)
                    ctl.FontSize = Num(xc, "FontSize", 8)
                    If xc.HasAttribute("Alignment") Then ctl.Alignment = CType([Enum].Parse(GetType(StringAlignment), xc.GetAttribute("Alignment")), StringAlignment)
                    sec.Controls.Add(ctl)
                Next
                mSections.Add(sec)
            Next
        End Sub

        Private Shared Function Num(ByVal xe As Xml.XmlElement, ByVal strName As String, ByVal sngDefault As Single) As Single
            If Not xe.HasAttribute(strName) Then Return sngDefault
            Return Single.Parse(xe.GetAttribute(strName), Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Raises DataInitialize, then FetchData until EOF. For each record the group headers from
        ''' the first whose field changed are laid out (a new page first where the layout says so
        ''' and the header is shown), then the detail. Each page starts with its page header.
        ''' </summary>
        Public Sub Run()
            Document.Pages.Clear()
            mPage = Nothing
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim groups = mSections.OfType(Of GroupHeader)().ToList()
            Dim prev(groups.Count - 1) As String
            Dim blnFirst As Boolean = True
            Do
                Dim args As New FetchEventArgs
                RaiseEvent FetchData(Me, args)
                If args.EOF Then Exit Do
                Dim blnChanged As Boolean = blnFirst
                For intI = 0 To groups.Count - 1
                    Dim strValue = Fields.Text(groups(intI).DataField)
                    blnChanged = blnChanged OrElse strValue <> prev(intI)
                    prev(intI) = strValue
                    If blnChanged Then
                        If groups(intI).NewPage AndAlso groups(intI).Visible AndAlso mPage IsNot Nothing Then EndPage()
                        Place(groups(intI))
                    End If
                Next
                ' Group footers are read from the layout but never placed here, unlike
                ' ActiveReports, which prints a group's footer when that group ends.
                Place(mSections.OfType(Of Detail)().First())
                blnFirst = False
            Loop
            If mPage IsNot Nothing Then EndPage()
            For Each p In Document.Pages
                p.PageCount = Document.Pages.Count
            Next
        End Sub

        Private Sub Bind(ByVal sec As Section)
            For Each ctl In sec.Controls
                If ctl.DataField <> "" Then ctl.Text = Fields.Text(ctl.DataField)
            Next
        End Sub

        Private Sub Place(ByVal sec As Section)
            Bind(sec)
            sec.RaiseFormat()
            If Not sec.Visible Then Return
            Dim sngBottom = Document.PageHeight - Document.Margin - PageFooterHeight()
            If mPage IsNot Nothing AndAlso msngY + sec.Height > sngBottom Then EndPage()
            If mPage Is Nothing Then StartPage()
            Emit(sec)
        End Sub

        Private Function PageFooterHeight() As Single
            Dim pf = mSections.OfType(Of PageFooter)().FirstOrDefault()
            Return If(pf Is Nothing OrElse Not pf.Visible, 0, pf.Height)
        End Function

        Private Sub StartPage()
            mPage = New Global.DataDynamics.ActiveReports.Document.Page(Document, Document.Pages.Count + 1)
            Document.Pages.Add(mPage)
            msngY = Document.Margin
            For Each ph In mSections.OfType(Of PageHeader)()
                Bind(ph)
                ph.RaiseFormat()
                If ph.Visible Then Emit(ph)
            Next
        End Sub

        Private Sub EndPage()
            For Each pf In mSections.OfType(Of PageFooter)()
                Bind(pf)
                pf.RaiseFormat()
                msngY = Document.PageHeight - Document.Margin - pf.Height
                If pf.Visible Then Emit(pf)
            Next
            mPage = Nothing
        End Sub

        ''' <summary>Puts the section's visible controls that lie within its height on the page.</summary>
        Private Sub Emit(ByVal sec As Section)
            If sec.BackColor.A > 0 AndAlso sec.Height > 0 Then
                mPage.Items.Add(New Global.DataDynamics.ActiveReports.Document.PageItem With {
                    .Bounds = New RectangleF(Document.Margin, msngY, Document.PageWidth - 2 * Document.Margin, sec.Height), .BackColor = sec.BackColor})
            End If
            For Each ctl In sec.Controls
                ' Sections keep their layout height, and controls starting below it are dropped,
                ' whereas ActiveReports can grow a section to fit its controls.
                If ctl.Visible AndAlso ctl.Top < sec.Height Then
                    Dim tb = TryCast(ctl, TextBox)
                    mPage.Items.Add(New Global.DataDynamics.ActiveReports.Document.PageItem With {
                        .Bounds = New RectangleF(Document.Margin + ctl.Left, msngY + ctl.Top, ctl.Width, ctl.Height),
                        .Text = ctl.Text, .FontSize = ctl.FontSize, .Bold = ctl.Bold, .Alignment = ctl.Alignment,
                        .IsLine = TypeOf ctl Is Line,
                        .PageNumber = If(tb IsNot Nothing AndAlso tb.PageNumber, If(tb.SummaryRunning = SummaryRunning.All, 2, 1), 0)})
                End If
            Next
            msngY += sec.Height
        End Sub
    End Class
End Namespace
