''' <summary>
''' The open database connection and the invoice number counter.
''' </summary>
Public Class clsCommDB

    Public mcnnMate As Npgsql.NpgsqlConnection
    ''' <summary>
    ''' The last invoice number drawn by pfcGetSeikySEQ_999.
    ''' </summary>
    Public mintSeikySEQ_999 As Integer

    '請求書Ｎｏ採番(SAIBAN の KBN 999 の SEQ に 1 を足す)
    Public Function pfcGetSeikySEQ_999() As Integer
        mintSeikySEQ_999 = fncGetTable(mcnnMate, "UPDATE SAIBAN SET SEQ = SEQ + 1 WHERE KBN = @P0 RETURNING SEQ", 999).Rows(0)("SEQ")
        Return mintSeikySEQ_999
    End Function

End Class
