' A plain stand-in for the DataDynamics ActiveReports report engine, which can't be had here:
' the pages of a run report, drawn with GDI+, shown in a viewer control, exported to PDF through
' PDFsharp, and "printed". The printer is a device: this stand-in's Print writes the pages as PNG
' files into a folder named after the printer, inside the spool folder that the environment
' variable AR_SPOOL names (default: the temp folder).

Namespace DataDynamics.ActiveReports.Document

    Public Class PageItem
        Public Bounds As RectangleF
        Public Text As String = ""
        Public FontSize As Single
        Public Bold As Boolean
        Public Alignment As StringAlignment
        Public IsLine As Boolean
        Public BackColor As Color = Color.Transparent
        ''' <summary>0 plain text, 1 the page number, 2 the page count.</summary>
        Public PageNumber As Integer
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of PageItem)
        Public ReadOnly Number As Integer
        Public PageCount As Integer
        Private ReadOnly mDoc As Document

        Public Sub New(ByVal doc As Document, ByVal intNumber As Integer)
            mDoc = doc
            Number = intNumber
        End Sub

        ''' <summary>The text of an item as drawn, with page numbers filled in.</summary>
        Public Function ItemText(ByVal item As PageItem) As String
            Select Case item.PageNumber
                Case 1 : Return CStr(Number)
                Case 2 : Return CStr(PageCount)
                Case Else : Return item.Text
            End Select
        End Function

        Public Function Render(ByVal intDpi As Integer) As Bitmap
            Dim bmp As New Bitmap(CInt(mDoc.PageWidth * intDpi), CInt(mDoc.PageHeight * intDpi))
            bmp.SetResolution(intDpi, intDpi)
            Using g = Graphics.FromImage(bmp)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                For Each item In Items
                    Dim rc As New RectangleF(item.Bounds.X * intDpi, item.Bounds.Y * intDpi, item.Bounds.Width * intDpi, item.Bounds.Height * intDpi)
                    If item.BackColor.A > 0 Then
                        Using br As New SolidBrush(item.BackColor)
                            g.FillRectangle(br, rc)
                        End Using
                    ElseIf item.IsLine Then
                        Using pen As New Pen(Color.Black, intDpi / 100.0F)
                            g.DrawLine(pen, rc.Left, rc.Top, rc.Right, rc.Bottom)
                        End Using
                    Else
                        Using fnt As New Font(If(mDoc.FontName = "", FontFamily.GenericSansSerif.Name, mDoc.FontName), item.FontSize * intDpi / 72, If(item.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel),
                              fmt As New StringFormat With {.Alignment = item.Alignment, .FormatFlags = StringFormatFlags.NoWrap}
                            g.DrawString(ItemText(item), fnt, Brushes.Black, rc, fmt)
                        End Using
                    End If
                Next
            End Using
            Return bmp
        End Function
    End Class

    Public Class Document
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Bookmarks As New List(Of String)
        Public PageWidth As Single
        Public PageHeight As Single
        Public Margin As Single
        Public FontName As String = ""

        ''' <summary>Writes the pages as PNG files into the spool folder of that printer.</summary>
        Public Sub Print(ByVal strPrinterName As String)
            Dim strSpool = Environment.GetEnvironmentVariable("AR_SPOOL")
            If String.IsNullOrEmpty(strSpool) Then strSpool = Path.GetTempPath()
            Dim strDir = Path.Combine(strSpool, If(strPrinterName = "", "default", strPrinterName))
            Directory.CreateDirectory(strDir)
            Dim strJob = DateTime.Now.ToString("yyyyMMddHHmmssfff")
            For Each p In Pages
                Using bmp = p.Render(150)
                    bmp.Save(Path.Combine(strDir, strJob & "_" & p.Number.ToString("000") & ".png"), ImageFormat.Png)
                End Using
            Next
        End Sub
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Export.Pdf
    Public Class PdfExport
        ''' <summary>Hands each page, drawn as an image, to PDFsharp as one PDF page.</summary>
        Public Sub Export(ByVal doc As Global.DataDynamics.ActiveReports.Document.Document, ByVal strFileName As String)
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For Each p In doc.Pages
                    Dim pg = pdf.AddPage()
                    pg.Width = PdfSharp.Drawing.XUnit.FromInch(doc.PageWidth)
                    pg.Height = PdfSharp.Drawing.XUnit.FromInch(doc.PageHeight)
                    Using bmp = p.Render(150), ms As New MemoryStream
                        bmp.Save(ms, ImageFormat.Png)
                        ms.Position = 0
                        Using g = PdfSharp.Drawing.XGraphics.FromPdfPage(pg), img = PdfSharp.Drawing.XImage.FromStream(ms)
                            g.DrawImage(img, 0, 0, pg.Width.Point, pg.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFileName)
            End Using
        End Sub
    End Class
End Namespace

Namespace DataDynamics.ActiveReports.Viewer
    ''' <summary>Shows the pages of a document one under another.</summary>
    Public Class Viewer
        Inherits Panel

        Public Sub New()
            AutoScroll = True
            BackColor = Color.Gray
        End Sub

        Public WriteOnly Property Document As Global.DataDynamics.ActiveReports.Document.Document
            Set(ByVal value As Global.DataDynamics.ActiveReports.Document.Document)
                Controls.Clear()
                Dim intY = 10
                For Each p In value.Pages
                    Dim pic As New PictureBox With {.Image = p.Render(96), .SizeMode = PictureBoxSizeMode.AutoSize, .Location = New Point(10, intY)}
                    Controls.Add(pic)
                    intY += pic.Height + 10
                Next
            End Set
        End Property
    End Class
End Namespace
