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
        Using cmd As New Npgsql.NpgsqlCommand("UPDATE SAIBAN SET SEQ = SEQ + 1 WHERE KBN = @KBN RETURNING SEQ", mcnnMate)
            cmd.Parameters.AddWithValue("KBN", 999)
            mintSeikySEQ_999 = cmd.ExecuteScalar()
        End Using
        Return mintSeikySEQ_999
    End Function

End Class
