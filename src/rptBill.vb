''' <summary>
''' Builds an ActiveReports invoice from the rows of the global table gdtbMain: one invoice per
''' SKUBN_CD group, with a block per KYAKU_CD group inside it. The constructor loads the layout and
''' binds sections and controls by index. DataInitialize then declares the fields and group keys,
''' fills the page-header data from the system and store masters, and draws the first invoice
''' number. FetchData supplies one gdtbMain row per call and computes the carried-over balance,
''' sales, tax and closing balance. Across calls it keeps the previous invoice key, customer key,
''' sale date and a running line count in private fields, which GroupHeader1_Format and
''' PageHeader_Format later read.
''' </summary>
Public Class rptBill
    Inherits DataDynamics.ActiveReports.ActiveReport

    'このアーティファクトのボディを作成するために
    'ActiveReports デザイナが必要です。デザイナを使用して
    'アーティファクトを変更します。コード エディタを使用して
    'アーティファクトを変更しないようにしてください。

#Region " ActiveReports Designer Logical Structure "
    '<Structure()>
    'PageHeader -> PageHeader

    'GroupHeader1 -> GroupHeader
    'GroupHeader2 -> GroupHeader

    'Detail -> Detail

    'GroupFooter2 -> GroupFooter
    'GroupFooter1 -> GroupFooter

    'PageFooter -> PageFooter

#End Region

    ''' <summary>
    ''' Index of the next gdtbMain row to supply. It starts at 0 and advances once per FetchData
    ''' call, including for rows whose detail is hidden.
    ''' </summary>
    Private mintI As Integer = 0
    Private mRow_Main As DataRow
    ''' <summary>
    ''' Sale date of the previous row. -1 matches no date, so the next detail row prints its date
    ''' instead of leaving it blank.
    ''' </summary>
    Private mintOldSDate As Integer = -1
    ''' <summary>
    ''' Category codes captured when SKUBN_CD changes; GroupHeader1_Format turns them into names
    ''' through gdtbColor, gdtbSize and gdtbKisetu.
    ''' </summary>
    Private mintSKUBN1 As Integer
    Private mintSKUBN2 As Integer
    Private mintSKUBN3 As Integer
    ''' <summary>
    ''' Invoice number shown by PageHeader_Format; set in DataInitialize for the first invoice and
    ''' redrawn in FetchData for each later one.
    ''' </summary>
    Private mintSeikySEQ As Integer
    ''' <summary>
    ''' Previous SKUBN_CD and KYAKU_CD seen by FetchData. -1 makes the first row count as a change
    ''' for both.
    ''' </summary>
    Private mlngOldSKUBN_CD As Long = -1
    Private mlngOldKYAKU_CD As Long = -1
    ''' <summary>
    ''' Running count FetchData uses to decide when the sale date must be repeated; it is raised per
    ''' customer, per invoice and per visible detail row.
    ''' </summary>
    Private mintLineCount As Integer = 0

    ''' <summary>
    ''' The layout is loaded here so the sections and controls exist before ActiveReports raises
    ''' DataInitialize and the later events.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

#Region " ActiveReports Designer Created Scope "

    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach once InitializeReport assigns each
    ''' section from the loaded layout.
    ''' </summary>
    Private WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GroupHeader1 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GroupHeader2 As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GroupFooter2 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GroupFooter1 As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing

#End Region

    ''' <summary>
    ''' Each control below is bound by its position in its section's Controls collection inside
    ''' InitializeReport.
    ''' </summary>
    Private txtYMD As DataDynamics.ActiveReports.TextBox
    Private Label17 As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private Label12 As DataDynamics.ActiveReports.Label
    Private txtSEIKYSEQ As DataDynamics.ActiveReports.TextBox
    Private Shape As DataDynamics.ActiveReports.Shape
    Private Label34 As DataDynamics.ActiveReports.Label
    Private txtKYAKU_ZIPCD As DataDynamics.ActiveReports.TextBox
    Private txtSKUBN1_NM As DataDynamics.ActiveReports.TextBox
    Private txtSKUBN2_NM As DataDynamics.ActiveReports.TextBox
    Private txtSKUBN3_NM As DataDynamics.ActiveReports.TextBox
    Private txtNM As DataDynamics.ActiveReports.TextBox
    Private txtADDR1 As DataDynamics.ActiveReports.TextBox
    Private txtADDR2 As DataDynamics.ActiveReports.TextBox
    Private txtFAX As DataDynamics.ActiveReports.TextBox
    Private txtSKUBN_CD As DataDynamics.ActiveReports.TextBox
    Private txtTEL As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_ADDR1 As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_ADDR2 As DataDynamics.ActiveReports.TextBox
    Private Label19 As DataDynamics.ActiveReports.Label
    Private Label29 As DataDynamics.ActiveReports.Label
    Private Label30 As DataDynamics.ActiveReports.Label
    Private Label31 As DataDynamics.ActiveReports.Label
    Private Line65 As DataDynamics.ActiveReports.Line
    Private Line67 As DataDynamics.ActiveReports.Line
    Private Line69 As DataDynamics.ActiveReports.Line
    Private Line70 As DataDynamics.ActiveReports.Line
    Private Line71 As DataDynamics.ActiveReports.Line
    Private Line72 As DataDynamics.ActiveReports.Line
    Private Line75 As DataDynamics.ActiveReports.Line
    Private Label41 As DataDynamics.ActiveReports.Label
    Private txtSumURI As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private txtBank As DataDynamics.ActiveReports.TextBox
    Private txtBankID As DataDynamics.ActiveReports.TextBox
    Private Label7 As DataDynamics.ActiveReports.Label
    Private Line66 As DataDynamics.ActiveReports.Line
    Private Line1 As DataDynamics.ActiveReports.Line
    Private txtSumKURI As DataDynamics.ActiveReports.TextBox
    Private txtSumNYU As DataDynamics.ActiveReports.TextBox
    Private txtSumZENZAN As DataDynamics.ActiveReports.TextBox
    Private txtSumZAN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO As DataDynamics.ActiveReports.TextBox
    Private Line28 As DataDynamics.ActiveReports.Line
    Private Label13 As DataDynamics.ActiveReports.Label
    Private txtZIP As DataDynamics.ActiveReports.TextBox
    Private txtSumTAX As DataDynamics.ActiveReports.TextBox
    Private Label14 As DataDynamics.ActiveReports.Label
    Private Line29 As DataDynamics.ActiveReports.Line
    Private Label10 As DataDynamics.ActiveReports.Label
    Private Label As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line9 As DataDynamics.ActiveReports.Line
    Private Line8 As DataDynamics.ActiveReports.Line
    Private Line7 As DataDynamics.ActiveReports.Line
    Private Line6 As DataDynamics.ActiveReports.Line
    Private Line5 As DataDynamics.ActiveReports.Line
    Private Line2 As DataDynamics.ActiveReports.Line
    Private Label21 As DataDynamics.ActiveReports.Label
    Private Label11 As DataDynamics.ActiveReports.Label
    Private Label9 As DataDynamics.ActiveReports.Label
    Private Label8 As DataDynamics.ActiveReports.Label
    Private Label2 As DataDynamics.ActiveReports.Label
    Private Line12 As DataDynamics.ActiveReports.Line
    Private txtK_NM As DataDynamics.ActiveReports.TextBox
    Private txtKYAKU_CD As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Line3 As DataDynamics.ActiveReports.Line
    Private Line4 As DataDynamics.ActiveReports.Line
    Private txtKURI As DataDynamics.ActiveReports.TextBox
    Private txtNYU As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private txtURI As DataDynamics.ActiveReports.TextBox
    Private txtZENZAN As DataDynamics.ActiveReports.TextBox
    Private txtZAN As DataDynamics.ActiveReports.TextBox
    Private txtTAX As DataDynamics.ActiveReports.TextBox
    Private txtDENP As DataDynamics.ActiveReports.TextBox
    Private txtKUBNNM As DataDynamics.ActiveReports.TextBox
    Private txtURKEI As DataDynamics.ActiveReports.TextBox
    Private txtURKIN As DataDynamics.ActiveReports.TextBox
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtJANNM As DataDynamics.ActiveReports.TextBox
    Private txtSDATE As DataDynamics.ActiveReports.TextBox
    Private Line26 As DataDynamics.ActiveReports.Line
    Private Line13 As DataDynamics.ActiveReports.Line
    Private Line15 As DataDynamics.ActiveReports.Line
    Private Line16 As DataDynamics.ActiveReports.Line
    Private Line17 As DataDynamics.ActiveReports.Line
    Private Line18 As DataDynamics.ActiveReports.Line
    Private Line19 As DataDynamics.ActiveReports.Line
    Private Line21 As DataDynamics.ActiveReports.Line
    Private Line14 As DataDynamics.ActiveReports.Line
    Private Line22 As DataDynamics.ActiveReports.Line
    Private txtTANI_NM As DataDynamics.ActiveReports.TextBox
    Private txtDENP_KEI As DataDynamics.ActiveReports.TextBox
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtSumURKEI As DataDynamics.ActiveReports.TextBox
    Private txtSumDENP_KEI As DataDynamics.ActiveReports.TextBox
    Private Line24 As DataDynamics.ActiveReports.Line
    Private Line25 As DataDynamics.ActiveReports.Line
    Private Line23 As DataDynamics.ActiveReports.Line

    Public Sub InitializeReport()

        ' Reads the layout from the embedded .rpx resource; the section names used next must match
        ' the names in that layout or DirectCast gets Nothing.
        Me.LoadLayout(Me.GetType, "HS0910A.rptBill.rpx")

        Me.PageHeader = DirectCast(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GroupHeader1 = DirectCast(Me.Sections("GroupHeader1"), DataDynamics.ActiveReports.GroupHeader)
        Me.GroupHeader2 = DirectCast(Me.Sections("GroupHeader2"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = DirectCast(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GroupFooter2 = DirectCast(Me.Sections("GroupFooter2"), DataDynamics.ActiveReports.GroupFooter)
        Me.GroupFooter1 = DirectCast(Me.Sections("GroupFooter1"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = DirectCast(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)


        ' Controls are taken by index, so reordering controls in the designer silently binds these
        ' names to other controls, and an index landing on a control of another type fails the
        ' conversion at run time.
        txtYMD = Me.PageHeader.Controls(0)
        Label17 = Me.PageHeader.Controls(1)
        txtPage = Me.PageHeader.Controls(2)
        Label12 = Me.PageHeader.Controls(3)
        txtSEIKYSEQ = Me.PageHeader.Controls(4)

        Shape = Me.GroupHeader1.Controls(0)
        Label34 = Me.GroupHeader1.Controls(1)
        txtKYAKU_ZIPCD = Me.GroupHeader1.Controls(2)
        txtSKUBN1_NM = Me.GroupHeader1.Controls(3)
        txtSKUBN2_NM = Me.GroupHeader1.Controls(4)
        txtSKUBN3_NM = Me.GroupHeader1.Controls(5)
        txtNM = Me.GroupHeader1.Controls(6)
        txtADDR1 = Me.GroupHeader1.Controls(7)
        txtADDR2 = Me.GroupHeader1.Controls(8)
        txtFAX = Me.GroupHeader1.Controls(9)
        txtSKUBN_CD = Me.GroupHeader1.Controls(10)
        txtTEL = Me.GroupHeader1.Controls(11)
        txtKYAKU_ADDR1 = Me.GroupHeader1.Controls(12)
        txtKYAKU_ADDR2 = Me.GroupHeader1.Controls(13)
        Label19 = Me.GroupHeader1.Controls(14)
        Label29 = Me.GroupHeader1.Controls(15)
        Label30 = Me.GroupHeader1.Controls(16)
        Label31 = Me.GroupHeader1.Controls(17)
        Line65 = Me.GroupHeader1.Controls(18)
        Line67 = Me.GroupHeader1.Controls(19)
        Line69 = Me.GroupHeader1.Controls(20)
        Line70 = Me.GroupHeader1.Controls(21)
        Line71 = Me.GroupHeader1.Controls(22)
        Line72 = Me.GroupHeader1.Controls(23)
        Line75 = Me.GroupHeader1.Controls(24)
        Label41 = Me.GroupHeader1.Controls(25)
        txtSumURI = Me.GroupHeader1.Controls(26)
        Label5 = Me.GroupHeader1.Controls(27)
        Label6 = Me.GroupHeader1.Controls(28)
        txtBank = Me.GroupHeader1.Controls(29)
        txtBankID = Me.GroupHeader1.Controls(30)
        Label7 = Me.GroupHeader1.Controls(31)
        Line66 = Me.GroupHeader1.Controls(32)
        Line1 = Me.GroupHeader1.Controls(33)
        txtSumKURI = Me.GroupHeader1.Controls(34)
        txtSumNYU = Me.GroupHeader1.Controls(35)
        txtSumZENZAN = Me.GroupHeader1.Controls(36)
        txtSumZAN = Me.GroupHeader1.Controls(37)
        txtTENPO = Me.GroupHeader1.Controls(38)
        Line28 = Me.GroupHeader1.Controls(39)
        Label13 = Me.GroupHeader1.Controls(40)
        txtZIP = Me.GroupHeader1.Controls(41)
        txtSumTAX = Me.GroupHeader1.Controls(42)
        Label14 = Me.GroupHeader1.Controls(43)
        Line29 = Me.GroupHeader1.Controls(44)

        Label10 = Me.GroupHeader2.Controls(0)
        Label = Me.GroupHeader2.Controls(1)
        Line11 = Me.GroupHeader2.Controls(2)
        Line9 = Me.GroupHeader2.Controls(3)
        Line8 = Me.GroupHeader2.Controls(4)
        Line7 = Me.GroupHeader2.Controls(5)
        Line6 = Me.GroupHeader2.Controls(6)
        Line5 = Me.GroupHeader2.Controls(7)
        Line2 = Me.GroupHeader2.Controls(8)
        Label21 = Me.GroupHeader2.Controls(9)
        Label11 = Me.GroupHeader2.Controls(10)
        Label9 = Me.GroupHeader2.Controls(11)
        Label8 = Me.GroupHeader2.Controls(12)
        Label2 = Me.GroupHeader2.Controls(13)
        Line12 = Me.GroupHeader2.Controls(14)
        txtK_NM = Me.GroupHeader2.Controls(15)
        txtKYAKU_CD = Me.GroupHeader2.Controls(16)
        Label1 = Me.GroupHeader2.Controls(17)
        Label3 = Me.GroupHeader2.Controls(18)
        Line3 = Me.GroupHeader2.Controls(19)
        Line4 = Me.GroupHeader2.Controls(20)
        txtKURI = Me.GroupHeader2.Controls(21)
        txtNYU = Me.GroupHeader2.Controls(22)
        Line = Me.GroupHeader2.Controls(23)
        txtURI = Me.GroupHeader2.Controls(24)
        txtZENZAN = Me.GroupHeader2.Controls(25)
        txtZAN = Me.GroupHeader2.Controls(26)
        txtTAX = Me.GroupHeader2.Controls(27)

        txtDENP = Me.Detail.Controls(0)
        txtKUBNNM = Me.Detail.Controls(1)
        txtURKEI = Me.Detail.Controls(2)
        txtURKIN = Me.Detail.Controls(3)
        txtKOSU = Me.Detail.Controls(4)
        txtJANNM = Me.Detail.Controls(5)
        txtSDATE = Me.Detail.Controls(6)
        Line26 = Me.Detail.Controls(7)
        Line13 = Me.Detail.Controls(8)
        Line15 = Me.Detail.Controls(9)
        Line16 = Me.Detail.Controls(10)
        Line17 = Me.Detail.Controls(11)
        Line18 = Me.Detail.Controls(12)
        Line19 = Me.Detail.Controls(13)
        Line21 = Me.Detail.Controls(14)
        Line14 = Me.Detail.Controls(15)
        Line22 = Me.Detail.Controls(16)
        txtTANI_NM = Me.Detail.Controls(17)
        txtDENP_KEI = Me.Detail.Controls(18)

        Label4 = Me.GroupFooter2.Controls(0)
        txtSumURKEI = Me.GroupFooter2.Controls(1)
        txtSumDENP_KEI = Me.GroupFooter2.Controls(2)
        Line24 = Me.GroupFooter2.Controls(3)
        Line25 = Me.GroupFooter2.Controls(4)
        Line23 = Me.GroupFooter2.Controls(5)

    End Sub

    ''' <summary>
    ''' Runs once before the first FetchData. It declares every field FetchData writes by name, so a
    ''' name missing here fails there. It also sets gint端数処理, which the tax helpers in FetchData
    ''' use.
    ''' </summary>
    Private Sub rptBill_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' The outer group breaks on SKUBN_CD and starts a new page for each value; the inner group
        ' breaks on KYAKU_CD and repeats its header on each page. Both breaks occur when the value
        ' changes, so gdtbMain must already be ordered by SKUBN_CD and then KYAKU_CD.
        Me.GroupHeader1.DataField = "SKUBN_CD"
        Me.GroupHeader1.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.FirstDetail
        Me.GroupHeader1.KeepTogether = True
        Me.GroupHeader1.NewPage = DataDynamics.ActiveReports.NewPage.Before
        Me.GroupHeader1.RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.None
        Me.GroupHeader2.DataField = "KYAKU_CD"
        Me.GroupHeader2.GroupKeepTogether = DataDynamics.ActiveReports.GroupKeepTogether.All
        Me.GroupHeader2.KeepTogether = True
        Me.GroupHeader2.NewPage = DataDynamics.ActiveReports.NewPage.None
        Me.GroupHeader2.RepeatStyle = DataDynamics.ActiveReports.RepeatStyle.OnPageIncludeNoDetail
        Me.Fields.Add("SKUBN_CD")
        Me.Fields.Add("KYAKU_CD")
        Me.Fields.Add("K_NM")

        Me.Fields.Add("ZENZAN")
        Me.Fields.Add("NYU")
        Me.Fields.Add("KURI")
        Me.Fields.Add("URI")
        Me.Fields.Add("ZAN")

        Me.Fields.Add("SDATE")
        Me.Fields.Add("KUBNNM")
        Me.Fields.Add("DENP")
        Me.Fields.Add("JANNM")
        Me.Fields.Add("KOSU")
        Me.Fields.Add("URKIN")
        Me.Fields.Add("URKEI")
        Me.Fields.Add("DENP_KEI")
        Me.Fields.Add("TANI_NM")
        Me.Fields.Add("TAX")

        'ページヘッダーの部の項目の設定を行う
        Dim strWork As String
        ' Slashes are removed and the rest is read as an integer and laid out with the 年月日
        ' pattern. Text that is empty or not numeric after removing the slashes makes CInt throw
        ' here.
        strWork = Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")
        txtYMD.Text = Format(CInt(strWork), "0000年00月00日")

        'システムマスタ取得
        Dim mclsSYSTM As New clsSYSTM.mclsSYSTM
        '接続文字列設定
        mclsSYSTM.mcnnMate = gobjCommDB.mcnnMate
        ' The company code is set on entry 0 only after the clear, so the lookup runs with that
        ' single key.
        mclsSYSTM.mobjcommDB = gobjCommDB
        '会社コードセット
        mclsSYSTM.subシステム_Clear_All()
        mclsSYSTM.mudtSYSTM(0).mintKAISYA = gintIni会社

        '該当データを取得する
        Call mclsSYSTM.fncシステム_get()
        With mclsSYSTM
            Dim intI As Integer = 0
            ' Entry 0 of the system master feeds the sender block; its rounding mode becomes the
            ' global used by every tax calculation in FetchData.
            txtNM.Text = .mudtSYSTM(intI).mstrNM
            txtADDR1.Text = .mudtSYSTM(intI).mstrADDR1
            txtADDR2.Text = .mudtSYSTM(intI).mstrADDR2
            txtZIP.Text = "〒" & .mudtSYSTM(intI).mstrZIPCD
            txtTEL.Text = "TEL." & .mudtSYSTM(intI).mstrTEL
            txtFAX.Text = "FAX." & .mudtSYSTM(intI).mstrFAX
            gint端数処理 = .mudtSYSTM(intI).mintHASU
        End With

        '店舗マスタからのデータ取得
        Dim mclsTENPO As New clsTENPO.mclsTENPO
        mclsTENPO.mcnnMate = gobjCommDB.mcnnMate
        mclsTENPO.mobjcommDB = gobjCommDB
        With mclsTENPO
            '一行目のデータ取得
            Dim intI As Integer = 0

            .mudtTENPO(intI).mintKAISYA = gintIni会社
            .mudtTENPO(intI).mintCD = gintIni店舗

            ' When the store lookup fails, the bank boxes keep whatever text the layout gives
            ' them.
            If mclsTENPO.fnc店舗_get() = True Then
                txtBank.Text = .mudtTENPO(intI).mstrFBANK & " " & .mudtTENPO(intI).mstrFSTEN

                ' Account kind 0 and 1 get the matching prefix before the account number; any
                ' other value prints the number alone.
                If .mudtTENPO(intI).mintKKUBN = 0 Then
                    txtBankID.Text = "普通 " & .mudtTENPO(intI).mlngFKOZA.ToString

                ElseIf .mudtTENPO(intI).mintKKUBN = 1 Then
                    txtBankID.Text = "当座 " & .mudtTENPO(intI).mlngFKOZA.ToString

                Else
                    txtBankID.Text = .mudtTENPO(intI).mlngFKOZA.ToString
                End If

            End If

        End With

        '請求書Ｎｏは連番採番
        gobjCommDB.pfcGetSeikySEQ_999()
        ' This number belongs to the first invoice; FetchData draws fresh numbers only for later
        ' SKUBN_CD changes.
        mintSeikySEQ = gobjCommDB.mintSeikySEQ_999

        ' When gbln入金印字 is off, the prior balance, payment and carried-over totals are hidden, and
        ' FetchData leaves the carried-over amount out of the closing balance.
        txtSumZENZAN.Visible = gbln入金印字
        txtSumNYU.Visible = gbln入金印字
        txtSumKURI.Visible = gbln入金印字

    End Sub

#Region " Data Fetched "  '******************************************************

    'ActiveReportは設定されたレイアウトに従い順次FetchDataイベントを発生させます。
    'eArgs.EOFをFalseに設定してデータの供給を行い、True指定で終了します。

    Private Sub rptBill_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData

        Dim dec売上対象 As Decimal
        Dim dec消費税額 As Decimal
        Dim dec非課税売上 As Decimal
        Dim dec今回消費税 As Decimal

        '行№+1が行数以上なら終了
        If mintI > gdtbMain.Rows.Count - 1 Then
            ' Past the last row, or at once when gdtbMain is empty, EOF ends the report; every
            ' other path leaves EOF False so that the row is consumed.
            eArgs.EOF = True

            Exit Sub

        End If

        ' The row is kept in a field, so the code that follows reads the same row throughout this
        ' call.
        mRow_Main = gdtbMain.Rows(mintI)

        '分類コード
        Fields("SKUBN_CD").Value = mRow_Main("SKUBN_CD")
        '顧客コード
        Fields("KYAKU_CD").Value = mRow_Main("KYAKUCD")
        '顧客名
        Fields("K_NM").Value = mRow_Main("KYAKUNM").ToString & "  様"

        '前回売上対象
        Dim decZENZAN_D As Decimal = mRow_Main("KURI_TAISYOU_D")
        ' These three carried-over amounts are added into the previous balance. Only the _D part
        ' gets a computed tax difference (decZENZAN_Z); the _S and _H parts are added as they are.
        Dim decZENZAN_S As Decimal = mRow_Main("KURI_TAISYOU_S")
        Dim decZENZAN_H As Decimal = mRow_Main("KURI_TAISYOU_H")
        Dim decZENZAN_Z As Decimal = 0
        Dim decZENZAN_B As Decimal = 0

        '掛け率後売上金額(繰り越し)
        If decZENZAN_D <> 0 Then
            '外税、内税(税込額から税抜き額引く)
            decZENZAN_Z = fncGet税込額(decZENZAN_D, gint端数処理, gdec税率) - decZENZAN_D
        End If

        '前月残(総額・外税・内税・非課税)
        Fields("ZENZAN").Value = CType(mRow_Main("ZENZAN"), Decimal) + decZENZAN_D + decZENZAN_S + decZENZAN_H + decZENZAN_Z

        '入金(総額・外税・内税・非課税)
        Fields("NYU").Value = mRow_Main("NYU")
        '繰越し(=前月-入金)
        Fields("KURI").Value = CDec(Fields("ZENZAN").Value) - CDec(mRow_Main("NYU"))

        '売上対象
        dec売上対象 = mRow_Main("TAISYOU_D")
        '消費税
        dec消費税額 = mRow_Main("TAISYOU_S")
        '非課税売上
        dec非課税売上 = mRow_Main("TAISYOU_H")
        '今回消費税
        dec今回消費税 = 0
        '今回内消費税
        Dim dec今回内消費税 As Decimal = 0

        '掛け率後売上金額(外税)
        If dec売上対象 <> 0 Then
            '外税
            dec今回消費税 = fncGet税込額(dec売上対象, gint端数処理, gdec税率) - dec売上対象

        End If

        '掛け率後売上金額(内税・非課税)
        If dec消費税額 <> 0 Then
            '内税
            dec今回内消費税 = dec消費税額 - fncGet税抜額(dec消費税額, gint端数処理, gdec税率)

        End If

        '今回売上額(外税+内税+非課税)
        Fields("URI").Value = dec売上対象 + dec消費税額 - dec今回内消費税 + dec非課税売上

        '今回消費税額(外税)
        Fields("TAX").Value = dec今回消費税 + dec今回内消費税

        '残高  再計算
        If gbln入金印字 = True Then
            Fields("ZAN").Value = CDec(Fields("KURI").Value) + CDec(Fields("URI").Value) + dec今回消費税 + dec今回内消費税

        Else
            Fields("ZAN").Value = CDec(Fields("URI").Value) + dec今回消費税 + dec今回内消費税

        End If

        '納品計、小数、売上金額はクリア
        Fields("DENP_KEI").Value = ""
        Fields("URKEI").Value = ""
        Fields("KOSU").Value = ""
        Fields("URKIN").Value = ""
        Fields("TANI_NM").Value = ""

        '当ページの最終顧客の明細の下に　当月計、前月繰り越し、の計５行を含めて３行が
        '収まらない場合、改ページしておく
        If mlngOldKYAKU_CD <> CLng(Fields("KYAKU_CD").Value) Then
            ' A new customer forces the date to print again and adds 3 to the count. If the
            ' invoice changes on the same row, the count is then overwritten with 11.
            mintOldSDate = -1
            mintLineCount = mintLineCount + 3

        End If

        ' Stored after the comparison, so the check above always sees the previous row's customer.
        mlngOldKYAKU_CD = Fields("KYAKU_CD").Value

        ' A change of SKUBN_CD starts a new invoice. It draws the next number, stores the category
        ' codes GroupHeader1_Format reads, and restarts the count at 11 for the header block. The
        ' -1 starting value makes the first row always take this branch; the first invoice keeps
        ' the number drawn in DataInitialize.
        If mlngOldSKUBN_CD <> CLng(mRow_Main("SKUBN_CD")) Then
            If mlngOldSKUBN_CD <> -1 Then
                gobjCommDB.pfcGetSeikySEQ_999()
                mintSeikySEQ = gobjCommDB.mintSeikySEQ_999
            End If

            mintSKUBN1 = mRow_Main("SKUBN1")
            mintSKUBN2 = mRow_Main("SKUBN2")
            mintSKUBN3 = mRow_Main("SKUBN3")

            mintLineCount = 11

        End If

        ' Updated on every row, so only the first row of each SKUBN_CD run takes the branch above.
        mlngOldSKUBN_CD = mRow_Main("SKUBN_CD")


        ' This only resets the count and forces the next printed date; the page break itself comes
        ' from the layout and group settings. Example: from 11, after 25 visible rows the count is
        ' 36, and the next row resets it to 0 and prints its date.
        If mintLineCount >= 36 Then
            mintOldSDate = -1
            mintLineCount = 0

        End If

        '入金のデータ(前月残、入金、繰り越しは総計の行で表示)は、グループ
        '内の明細行は空っぽで表示するため、日付・分類・売上日付・伝票№は
        '凡例に"0"をセットしておく ⇒ 印刷しない
        If CInt(mRow_Main("TYPE")) = 0 Then
            ' TYPE 0 rows are still handed to the report, so their balance fields reach the group
            ' sections while the detail line stays hidden.
            mintOldSDate = -1
            Detail.Visible = False

        Else

            '売上日付
            If mintOldSDate <> CInt(mRow_Main("SDATE")) Then
                ' An eight-digit integer such as 12345678 becomes "1234/56/78"; a date equal to
                ' the previous row's prints blank.
                Fields("SDATE").Value = Format(mRow_Main("SDATE"), "0000/00/00")

            Else
                Fields("SDATE").Value = ""

            End If

            ' The date is recorded before the skips below, so a hidden row still blanks the date
            ' of a following row with the same date.
            mintOldSDate = mRow_Main("SDATE")
            '分類
            Fields("KUBNNM").Value = mRow_Main("KUBNNM")
            '伝票№
            Fields("DENP").Value = mRow_Main("DENP")
            '分類が"入金"の場合、スキップする
            If CStr(mRow_Main("KUBNNM")) = "入金" Then
                '加算しちゃいかんね
                Detail.Visible = False

                ' Jumping to NextRecord skips the product columns and the count increment but
                ' still advances mintI and keeps EOF False.
                GoTo NextRecord

            End If
            '行№が"99999999"の場合、スキップする
            If CInt(mRow_Main("LINE")) = 99999999 Then
                '加算しちゃいかんね
                Detail.Visible = False

                GoTo NextRecord

            End If
            '商品名
            Fields("JANNM").Value = mRow_Main("JANNM")
            '小数(数量)
            Fields("KOSU").Value = mRow_Main("KOSU")
            '売上数量
            Fields("URKEI").Value = mRow_Main("URKEI")
            '売上金額
            Fields("URKIN").Value = mRow_Main("URKIN")
            '単位名
            Fields("TANI_NM").Value = GetSyohnTani(mRow_Main("JAN_TANI"))
            ' Only a visible detail line adds 1 to the count that the 36 check reads.
            Detail.Visible = True
            mintLineCount = mintLineCount + 1

        End If

NextRecord:
        ' Advancing here on every path but EOF means each gdtbMain row is supplied exactly once.
        mintI = mintI + 1
        eArgs.EOF = False

    End Sub
#End Region

    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format

    End Sub

    ''' <summary>
    ''' Runs when a new SKUBN_CD group is formatted, after FetchData has stored that group's
    ''' category codes in mintSKUBN1 to mintSKUBN3.
    ''' </summary>
    Private Sub GroupHeader1_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.Format
        With gFrmプリント範囲

            txtSKUBN1_NM.Text = .fncGetNM_MyTable(.gdtbColor, mintSKUBN1)
            txtSKUBN2_NM.Text = .fncGetNM_MyTable(.gdtbSize, mintSKUBN2)
            txtSKUBN3_NM.Text = .fncGetNM_MyTable(.gdtbKisetu, mintSKUBN3)

        End With

        '顧客マスタからのデータ取得
        With gobjKMF
            '一行目のデータ取得
            .mudtKMF(0).mintKAISYA = gintIni会社
            ' The customer key is the text of txtSKUBN_CD converted to Long, so that text must be
            ' numeric for this assignment to succeed.
            .mudtKMF(0).mlngCD = txtSKUBN_CD.Text

            If .fnc顧客_get() = True Then
                txtKYAKU_ZIPCD.Text = "〒" & .mudtKMF(0).mstrZIPCD
                txtKYAKU_ADDR1.Text = .mudtKMF(0).mstrADDR1
                txtKYAKU_ADDR2.Text = .mudtKMF(0).mstrADDR2

            Else

                ' On a failed lookup only the 〒 mark is shown and both address lines are blanked,
                ' so the previous invoice's address does not carry over.
                txtKYAKU_ZIPCD.Text = "〒"
                txtKYAKU_ADDR1.Text = ""
                txtKYAKU_ADDR2.Text = ""

            End If

        End With

    End Sub

    Private Sub GroupHeader1_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.BeforePrint

    End Sub

    Private Sub GroupHeader1_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader1.AfterPrint

    End Sub

    Private Sub GroupHeader2_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader2.BeforePrint

    End Sub

    Private Sub GroupHeader2_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader2.Format

    End Sub

    Private Sub GroupHeader2_AfterPrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles GroupHeader2.AfterPrint

    End Sub

    Private Sub PageHeader_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.Format

        ' The "#####0" pattern shows at least one digit, so a number of 0 prints as "0".
        txtSEIKYSEQ.Text = Format(mintSeikySEQ, "#####0")

    End Sub

    Private Sub PageHeader_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageHeader.BeforePrint

    End Sub

    Private Sub PageFooter_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.Format

    End Sub

    Private Sub PageFooter_BeforePrint(ByVal sender As Object, ByVal e As System.EventArgs) Handles PageFooter.BeforePrint

    End Sub

End Class
