''' <summary>
''' Start of the program, the globals the report reads, and the tax and unit functions.
''' </summary>
Module modMain

    Public gFrmプリント範囲 As frmプリント範囲
    Public gobjCommDB As New clsCommDB
    Public gobjKMF As clsKMF.mclsKMF
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    ''' <summary>
    ''' 0 切り捨て、1 四捨五入、2 切り上げ。rptBill が SYSTM.HASU から置く。
    ''' </summary>
    Public gint端数処理 As Integer
    ''' <summary>
    ''' Percent, e.g. 10.
    ''' </summary>
    Public gdec税率 As Decimal
    Public gbln入金印字 As Boolean
    Public gdtbMain As DataTable

    Public Sub Main()
        Call sub初期処理()
        Application.Run(gFrmプリント範囲)
    End Sub

    ''' <summary>
    ''' Reads HS0910A.ini from the program's folder, opens the connection and creates the customer
    ''' master and the print range window.
    ''' </summary>
    Public Sub sub初期処理()
        'INIファイル読込(キー=値)
        Dim dicIni As New Dictionary(Of String, String)
        For Each strLine As String In IO.File.ReadAllLines(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HS0910A.ini"))
            Dim intI As Integer = strLine.IndexOf("=")
            If intI > 0 Then dicIni(strLine.Substring(0, intI).Trim) = strLine.Substring(intI + 1).Trim
        Next
        gintIni会社 = dicIni("会社")
        gintIni店舗 = dicIni("店舗")
        gdec税率 = dicIni("税率")

        'データベース接続
        gobjCommDB.mcnnMate = New Npgsql.NpgsqlConnection(dicIni("接続"))
        gobjCommDB.mcnnMate.Open()

        '顧客マスタ
        gobjKMF = New clsKMF.mclsKMF
        gobjKMF.mcnnMate = gobjCommDB.mcnnMate
        gobjKMF.mobjcommDB = gobjCommDB

        gFrmプリント範囲 = New frmプリント範囲
    End Sub

    ''' <summary>
    ''' Runs a SELECT with the values as parameters @P0, @P1, ... and returns its rows.
    ''' </summary>
    Public Function fncGetTable(ByVal cnn As Npgsql.NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objP() As Object) As DataTable
        Dim dtbWork As New DataTable
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, cnn)
            For intI As Integer = 0 To objP.Length - 1
                cmd.Parameters.AddWithValue("P" & intI, objP(intI))
            Next
            Using rdr As Npgsql.NpgsqlDataReader = cmd.ExecuteReader()
                dtbWork.Load(rdr)
            End Using
        End Using
        Return dtbWork
    End Function

    ''' <summary>
    ''' Rounds by int端数処理: 0 toward zero, 1 half away from zero, 2 away from zero.
    ''' </summary>
    Private Function fnc端数処理(ByVal dec金額 As Decimal, ByVal int端数処理 As Integer) As Decimal
        Select Case int端数処理
            Case 1
                Return Math.Round(dec金額, MidpointRounding.AwayFromZero)
            Case 2
                Return Math.Sign(dec金額) * Math.Ceiling(Math.Abs(dec金額))
            Case Else
                Return Math.Truncate(dec金額)
        End Select
    End Function

    '税込額 = 金額 + 端数処理(金額 × 税率 / 100)
    Public Function fncGet税込額(ByVal dec金額 As Decimal, ByVal int端数処理 As Integer, ByVal dec税率 As Decimal) As Decimal
        Return dec金額 + fnc端数処理(dec金額 * dec税率 / 100, int端数処理)
    End Function

    '税抜額 = 税込額 - 端数処理(税込額 × 税率 / (100 + 税率))
    Public Function fncGet税抜額(ByVal dec税込額 As Decimal, ByVal int端数処理 As Integer, ByVal dec税率 As Decimal) As Decimal
        Return dec税込額 - fnc端数処理(dec税込額 * dec税率 / (100 + dec税率), int端数処理)
    End Function

    ''' <summary>
    ''' The unit name of a code from TANI, "" when there is none.
    ''' </summary>
    Public Function GetSyohnTani(ByVal intCD As Integer) As String
        Dim dtbWork As DataTable = fncGetTable(gobjCommDB.mcnnMate, "SELECT NM FROM TANI WHERE CD = @P0", intCD)
        If dtbWork.Rows.Count = 0 Then Return ""
        Return dtbWork.Rows(0)("NM")
    End Function

End Module
