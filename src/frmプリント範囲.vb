''' <summary>
''' The print range window, the program's main window: the user types the date range, chooses
''' whether payments are printed and presses 印刷 to print the invoices of that range.
''' </summary>
Public Class frmプリント範囲

    ''' <summary>
    ''' Colour, size and season names (CD, NM) that rptBill prints for SKUBN1..3.
    ''' </summary>
    Public gdtbColor As DataTable
    Public gdtbSize As DataTable
    Public gdtbKisetu As DataTable

    Private Sub frmプリント範囲_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'カラー・サイズ・季節の名称を読み込む
        gdtbColor = fncGetTable(gobjCommDB.mcnnMate, "SELECT CD, NM FROM COLOR")
        gdtbSize = fncGetTable(gobjCommDB.mcnnMate, "SELECT CD, NM FROM SIZE")
        gdtbKisetu = fncGetTable(gobjCommDB.mcnnMate, "SELECT CD, NM FROM KISETU")
    End Sub

    ''' <summary>
    ''' The NM of the row of dtb whose CD is intCD, "" when there is none.
    ''' </summary>
    Public Function fncGetNM_MyTable(ByVal dtb As DataTable, ByVal intCD As Integer) As String
        Dim rowWork() As DataRow = dtb.Select("CD = " & intCD)
        If rowWork.Length = 0 Then Return ""
        Return rowWork(0)("NM")
    End Function

    Private Sub btn印刷_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn印刷.Click
        gbln入金印字 = chk入金印字.Checked

        '範囲の請求データを取得する(年月日はスラッシュを除いた数値)
        gdtbMain = fncGetTable(gobjCommDB.mcnnMate, "SELECT * FROM SEIKY WHERE SDATE BETWEEN @P0 AND @P1 ORDER BY SKUBN_CD, KYAKUCD, TYPE, SDATE, DENP, LINE",
                               CInt(Replace(txt年月日From.Text, "/", "")), CInt(Replace(txt年月日To.Text, "/", "")))

        Dim rpt As New rptBill
        rpt.Run()
        rpt.Document.Print()
    End Sub

End Class
