Namespace clsSYSTM

    ''' <summary>
    ''' システムマスタ (SYSTM): the company's name, address and rounding mode.
    ''' </summary>
    Public Class mclsSYSTM

        ''' <summary>
        ''' The caller sets only mintKAISYA, and fncシステム_get fills every other member from the SYSTM
        ''' row of that company.
        ''' </summary>
        Public Structure udtSYSTM
            Public mintKAISYA As Integer
            Public mstrNM As String
            Public mstrADDR1 As String
            Public mstrADDR2 As String
            Public mstrZIPCD As String
            Public mstrTEL As String
            Public mstrFAX As String
            ''' <summary>
            ''' HASU is kept as a plain integer. When it is passed to modMain's rounding, 1 rounds
            ''' half away from zero, 2 rounds away from zero and every other value truncates.
            ''' </summary>
            Public mintHASU As Integer
        End Structure

        Public mcnnMate As Npgsql.NpgsqlConnection
        Public mobjcommDB As clsCommDB
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ' ReDim replaces the array with one new element holding default values, so mintKAISYA
            ' becomes 0 and the strings become Nothing. The company code must be set again before
            ' the next fncシステム_get.
            ReDim mudtSYSTM(0)
        End Sub

        '会社コード(mudtSYSTM(0).mintKAISYA)のデータを取得する
        Public Function fncシステム_get() As Boolean
            ' The lookup is by company only, and the first row that comes back fills the
            ' structure.
            Dim dtbWork As DataTable = fncGetTable(mcnnMate, "SELECT * FROM SYSTM WHERE KAISYA = @P0", mudtSYSTM(0).mintKAISYA)
            ' When no row is found, the method returns False and leaves the previously held values
            ' in place.
            If dtbWork.Rows.Count = 0 Then Return False

            With dtbWork.Rows(0)
                mudtSYSTM(0).mstrNM = .Item("NM")
                mudtSYSTM(0).mstrADDR1 = .Item("ADDR1")
                mudtSYSTM(0).mstrADDR2 = .Item("ADDR2")
                mudtSYSTM(0).mstrZIPCD = .Item("ZIPCD")
                mudtSYSTM(0).mstrTEL = .Item("TEL")
                mudtSYSTM(0).mstrFAX = .Item("FAX")
                mudtSYSTM(0).mintHASU = .Item("HASU")
            End With
            Return True
        End Function

    End Class

End Namespace
