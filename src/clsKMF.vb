Namespace clsKMF

    ''' <summary>
    ''' 顧客マスタ (KMF): the billing customer's postcode and address.
    ''' </summary>
    Public Class mclsKMF

        ''' <summary>
        ''' Key fields mintKAISYA and mlngCD are set by the caller before the lookup, and fnc顧客_get
        ''' fills the three address strings from the matching KMF row.
        ''' </summary>
        Public Structure udtKMF
            Public mintKAISYA As Integer
            Public mlngCD As Long
            Public mstrZIPCD As String
            Public mstrADDR1 As String
            Public mstrADDR2 As String
        End Structure

        Public mcnnMate As Npgsql.NpgsqlConnection
        Public mobjcommDB As clsCommDB
        ''' <summary>
        ''' Element 0 serves as both the lookup key and the result, so a caller writes the company
        ''' and customer codes here, calls fnc顧客_get and reads the address back from the same
        ''' element.
        ''' </summary>
        Public mudtKMF(0) As udtKMF

        '会社・顧客コード(mudtKMF(0))のデータを取得する。無い時は False
        Public Function fnc顧客_get() As Boolean
            ' The codes are bound as @P0 and @P1 through fncGetTable, and only the first row
            ' returned is used.
            Dim dtbWork As DataTable = fncGetTable(mcnnMate, "SELECT * FROM KMF WHERE KAISYA = @P0 AND CD = @P1", mudtKMF(0).mintKAISYA, mudtKMF(0).mlngCD)
            ' When no row matches, the address fields keep whatever they held before, so a caller
            ' must check the result before using them.
            If dtbWork.Rows.Count = 0 Then Return False

            With dtbWork.Rows(0)
                mudtKMF(0).mstrZIPCD = .Item("ZIPCD")
                mudtKMF(0).mstrADDR1 = .Item("ADDR1")
                mudtKMF(0).mstrADDR2 = .Item("ADDR2")
            End With
            Return True
        End Function

    End Class

End Namespace
