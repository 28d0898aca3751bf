''' <summary>
''' The jobs of HS0910A driven through the print range window as a user does, and the rules they
''' rest on. Each test starts the program through modMain and loads db/HS0910A.sql afresh.
''' </summary>
Public Class HS0910ATests

    ''' <summary>
    ''' A new instance runs for each test. It re-reads the ini file, opens a new connection and
    ''' recreates the window, then reloads the script so that data and the invoice counter start the
    ''' same every time.
    ''' </summary>
    Public Sub New()
        sub初期処理()
        sub実行(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "HS0910A.sql")))
        ' Show raises Load, which fills the colour, size and season tables the report looks names
        ' up in.
        gFrmプリント範囲.Show()
    End Sub

    Private Sub sub実行(ByVal strSQL As String)
        ' The whole script goes in one command and returns no rows.
        Using cmd As New Npgsql.NpgsqlCommand(strSQL, gobjCommDB.mcnnMate)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Types the sample range, sets 入金印字, presses 印刷 and returns the printed pages.
    ''' </summary>
    Private Function fnc印刷(ByVal bln入金印字 As Boolean) As String()
        ' Document.Print writes to standard output, so the output is captured here while 印刷 runs
        ' and the previous writer is restored afterwards.
        Dim objOut As New IO.StringWriter
        Dim objStdOut As IO.TextWriter = Console.Out
        With gFrmプリント範囲
            .txt年月日From.Text = "2026/11/01"
            .txt年月日To.Text = "2026/11/30"
            .chk入金印字.Checked = bln入金印字
            Console.SetOut(objOut)
            .btn印刷.PerformClick()
            Console.SetOut(objStdOut)
        End With
        ' RemoveEmptyEntries drops the empty text before the first marker, so element 0 holds page
        ' 1, starting with its number.
        Return objOut.ToString.Split({"==== Page "}, StringSplitOptions.RemoveEmptyEntries)
    End Function

    <Fact>
    Public Sub 起動で色_サイズ_季節の名称を読み込む()
        With gFrmプリント範囲
            Assert.Equal("黒", .fncGetNM_MyTable(.gdtbColor, 1))
            Assert.Equal("M", .fncGetNM_MyTable(.gdtbSize, 2))
            Assert.Equal("秋冬", .fncGetNM_MyTable(.gdtbKisetu, 2))
            ' Code 9 has no COLOR row, so the lookup returns an empty string.
            Assert.Equal("", .fncGetNM_MyTable(.gdtbColor, 9))
        End With
    End Sub

    <Fact>
    Public Sub 入金印字ありで請求書を印刷する()
        Dim strPage() As String = fnc印刷(True)

        '請求先コードごとに改ページし、請求書Ｎｏは欠番なく続く(最初は DataInitialize で採番した番号)
        Assert.Equal(2, strPage.Length)
        Assert.Contains("PageHeader: txtYMD=2026年11月01日  txtPage=1  txtSEIKYSEQ=1", strPage(0))
        Assert.Contains("PageHeader: txtYMD=2026年11月01日  txtPage=2  txtSEIKYSEQ=2", strPage(1))
        '会社・口座・請求先・分類名と請求書の計
        Assert.Contains("GroupHeader1: txtKYAKU_ZIPCD=〒150-0001  txtSKUBN1_NM=黒  txtSKUBN2_NM=S  txtSKUBN3_NM=春夏  txtNM=株式会社見本商事  txtADDR1=東京都千代田区丸の内1-1  txtADDR2=見本ビル3F  txtFAX=FAX.03-1234-5679  txtSKUBN_CD=1  txtTEL=TEL.03-1234-5678  txtKYAKU_ADDR1=東京都渋谷区神宮前1-2  txtKYAKU_ADDR2=見本マンション101  txtSumURI=7,800  txtBank=見本銀行 本店  txtBankID=普通 1234567  txtSumKURI=3,100  txtSumNYU=13,000  txtSumZENZAN=16,100  txtSumZAN=11,600  txtZIP=〒100-0005  txtSumTAX=700", strPage(0))
        ' The second page holds the other billing destination with its own address and sales
        ' total.
        Assert.Contains("txtKYAKU_ADDR1=大阪府大阪市北区梅田3-4  txtSumURI=2,600", strPage(1))
        '顧客ごとの計
        Assert.Contains("GroupHeader2: txtK_NM=山田商店  様  txtKYAKU_CD=101  txtKURI=3,100  txtNYU=8,000  txtURI=5,500  txtZENZAN=11,100  txtZAN=9,100  txtTAX=500", strPage(0))
        Assert.Contains("GroupHeader2: txtK_NM=鈴木洋品  様  txtKYAKU_CD=102  txtKURI=0  txtNYU=5,000  txtURI=2,300  txtZENZAN=5,000  txtZAN=2,500  txtTAX=200", strPage(0))
        Assert.Contains("GroupFooter2: txtSumURKEI=5,700", strPage(0))
        '明細: TYPE 0・入金・行№99999999 は印字せず、同じ日付は一度だけ、単位名を付ける
        Assert.Equal(6, strPage(0).Split({"Detail:"}, StringSplitOptions.None).Length - 1)
        ' Carriage returns are removed so that the expected vbLf line ends match whatever newline
        ' Console writes. The second line carries no txtSDATE.
        Assert.Contains("Detail: txtDENP=1  txtKUBNNM=売上  txtURKEI=3,000  txtURKIN=1,500  txtKOSU=2  txtJANNM=シャツ  txtSDATE=2026/11/05  txtTANI_NM=個" & vbLf & "Detail: txtDENP=1  txtKUBNNM=売上  txtURKEI=2,200  txtURKIN=2,200  txtKOSU=1  txtJANNM=ズボン  txtTANI_NM=枚" & vbLf, strPage(0).Replace(vbCr, ""))
    End Sub

    <Fact>
    Public Sub 入金印字なしで請求書を印刷する()
        Dim strPage As String = fnc印刷(False)(0)

        '前回残・入金・繰越の計は印字せず、残高は繰越を除く
        Assert.DoesNotContain("txtSumKURI", strPage)
        Assert.DoesNotContain("txtSumNYU", strPage)
        Assert.DoesNotContain("txtSumZENZAN", strPage)
        ' 11,600 with payments minus the 3,100 carried over gives 8,500. For customer 101, 9,100
        ' minus 3,100 gives 6,000.
        Assert.Contains("txtSumZAN=8,500", strPage)
        Assert.Contains("txtZAN=6,000", strPage)
    End Sub

    <Fact>
    Public Sub 口座区分_店舗と請求先の有無で印字が変わる()
        ' With no WHERE clause, every store row changes.
        sub実行("UPDATE TENPO SET KKUBN = 1")
        Assert.Contains("txtBankID=当座 1234567", fnc印刷(True)(0))
        sub実行("UPDATE TENPO SET KKUBN = 2")
        Assert.Contains("txtBank=見本銀行 本店  txtBankID=1234567  ", fnc印刷(True)(0))

        '店舗が無い時は口座欄はレイアウトのまま、請求先が無い時は住所を消す
        sub実行("DELETE FROM TENPO; DELETE FROM KMF WHERE CD = 2")
        Dim strPage() As String = fnc印刷(True)
        ' With no store row, each box prints its own name, which is its text in the layout.
        Assert.Contains("txtBank=txtBank  txtBankID=txtBankID  ", strPage(0))
        Assert.Contains("GroupHeader1: txtKYAKU_ZIPCD=〒  ", strPage(1))
        Assert.DoesNotContain("txtKYAKU_ADDR", strPage(1))
    End Sub

    <Fact>
    Public Sub 請求書Ｎｏは実行ごとに続く()
        fnc印刷(True)
        ' The first run draws 1 and 2, and the counter in SAIBAN is not reset within a test, so
        ' the second run continues at 3 and 4.
        Dim strPage() As String = fnc印刷(True)
        Assert.Contains("txtSEIKYSEQ=3", strPage(0))
        Assert.Contains("txtSEIKYSEQ=4", strPage(1))
    End Sub

    <Fact>
    Public Sub 税込額と税抜額を端数処理で丸める()
        '0 切り捨て(0 に向けて)、1 四捨五入、2 切り上げ。税額 10.5、10.1、-10.5
        Assert.Equal(115D, fncGet税込額(105, 0, 10))
        Assert.Equal(-115D, fncGet税込額(-105, 0, 10))
        ' Half away from zero turns 10.5 into 11 (116) and 10.1 into 10 (111). Mode 2 turns 10.1
        ' into 11 (112) and -10.5 into -11 (-116).
        Assert.Equal(116D, fncGet税込額(105, 1, 10))
        Assert.Equal(111D, fncGet税込額(101, 1, 10))
        Assert.Equal(112D, fncGet税込額(101, 2, 10))
        Assert.Equal(-116D, fncGet税込額(-105, 2, 10))
        '内税額 116 × 10 / 110 = 10.54…、115 × 10 / 110 = 10.45…
        Assert.Equal(106D, fncGet税抜額(116, 0, 10))
        Assert.Equal(105D, fncGet税抜額(116, 1, 10))
        Assert.Equal(105D, fncGet税抜額(115, 1, 10))
        Assert.Equal(104D, fncGet税抜額(115, 2, 10))
    End Sub

End Class
