''' <summary>
''' ヘッダーパネル：0 タイトル、1 システム名称、2 バージョン、3-8 店舗・端末・担当者の見出しと値、11 プリンター
''' </summary>
Public Class CntHP
    Inherits UserControl

    ''' <summary>
    ''' Text per label index, copied to the labels only by mcntHP_Disp; indices 9 and 10 have
    ''' zero-size labels.
    ''' </summary>
    Public mcntHP_NAME(11) As String
    Private mlblName(11) As Label

    Public Sub New()
        ' Parallel position tables by label index: X, Y and width of each label, with zeros for
        ' the unused 9 and 10.
        Dim intX() As Integer = {10, 10, 330, 620, 700, 620, 700, 620, 700, 0, 0, 780}
        Dim intY() As Integer = {6, 44, 44, 6, 6, 26, 26, 46, 46, 0, 0, 46}
        Dim intW() As Integer = {600, 310, 250, 80, 70, 80, 70, 80, 70, 0, 0, 210}
        Dock = DockStyle.Top
        Height = 70
        BackColor = Color.Navy
        For intI = 0 To 11
            ' Label 0 is 34 px tall to fit the 16 pt bold title; all the others are 20 px.
            mlblName(intI) = New Label With {.AutoSize = False, .ForeColor = Color.White, .Bounds = New Rectangle(intX(intI), intY(intI), intW(intI), If(intI = 0, 34, 20))}
            Controls.Add(mlblName(intI))
        Next
        mlblName(0).Font = New Font(Font.FontFamily, 16, FontStyle.Bold)
        mcntHP_Init()
    End Sub

    Public Sub mcntHP_Init()
        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    ''' <summary>
    ''' Must be called after changing mcntHP_NAME, because nothing updates the labels on its own.
    ''' </summary>
    Public Sub mcntHP_Disp()
        For intI = 0 To 11
            mlblName(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class
