Namespace clsTENPO

    ''' <summary>
    ''' 店舗マスタ (TENPO): the store's bank account that invoices are paid into.
    ''' </summary>
    Public Class mclsTENPO

        ''' <summary>
        ''' mintKAISYA and mintCD form the lookup key set by the caller, and the bank name, branch,
        ''' account kind and number are filled by fnc店舗_get.
        ''' </summary>
        Public Structure udtTENPO
            Public mintKAISYA As Integer
            Public mintCD As Integer
            Public mstrFBANK As String
            Public mstrFSTEN As String
            ''' <summary>
            ''' 0 普通, 1 当座.
            ''' </summary>
            Public mintKKUBN As Integer
            Public mlngFKOZA As Long
        End Structure

        Public mcnnMate As Npgsql.NpgsqlConnection
        Public mobjcommDB As clsCommDB
        ''' <summary>
        ''' As in the other masters, element 0 carries the key in and the account fields out.
        ''' </summary>
        Public mudtTENPO(0) As udtTENPO

        '会社・店舗コード(mudtTENPO(0))のデータを取得する。無い時は False
        Public Function fnc店舗_get() As Boolean
            Dim dtbWork As DataTable = fncGetTable(mcnnMate, "SELECT * FROM TENPO WHERE KAISYA = @P0 AND CD = @P1", mudtTENPO(0).mintKAISYA, mudtTENPO(0).mintCD)
            ' When no row is found, the bank fields are left unchanged. The tests show that with
            ' no store row the report prints the layout's own text in the bank boxes.
            If dtbWork.Rows.Count = 0 Then Return False

            With dtbWork.Rows(0)
                mudtTENPO(0).mstrFBANK = .Item("FBANK")
                mudtTENPO(0).mstrFSTEN = .Item("FSTEN")
                ' The tests show that 1 prints 当座 and 2 prints the number with no kind in front of
                ' it.
                mudtTENPO(0).mintKKUBN = .Item("KKUBN")
                mudtTENPO(0).mlngFKOZA = .Item("FKOZA")
            End With
            Return True
        End Function

    End Class

End Namespace
