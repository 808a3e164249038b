' Stand-ins for the maker's master libraries clsTENPO, clsBUMON, clsSYOHN, clsSNAME, clsSYSTM and
' clsKMF: each looks its master up in the database by the keys that the program sets.
Imports System.Data.OracleClient

Namespace clsTENPO
    Public Class mclsTENPO
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Public mintCD As Integer
        Public mstrTENPO_Name As String = ""

        ''' <summary>Reads the name of store mintCD into mstrTENPO_Name; False when there is none.</summary>
        Public Function fncTENPO_Check() As Boolean
            Return FncName(mstrTENPO_Name, mcnnMate, "SELECT tenpo_nm FROM tenpo WHERE kaisya = :k AND tenpo_cd = :c", "k", mintKAISYA, "c", mintCD)
        End Function

        ''' <summary>Fills dtb with the company's stores whose code lies in intFrom to intTo.</summary>
        Public Sub Fnc店舗をDataTableへ(dtb As DataTable, intFrom As Integer, intTo As Integer)
            dtb.Merge(FncSelect(mcnnMate, "SELECT tenpo_cd AS tenpo, tenpo_nm FROM tenpo WHERE kaisya = :k AND tenpo_cd BETWEEN :f AND :t ORDER BY tenpo_cd",
                                "k", mintKAISYA, "f", intFrom, "t", intTo), False, MissingSchemaAction.Ignore)
        End Sub
    End Class
End Namespace

Namespace clsBUMON
    Public Class mclsBUMON
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKaisya As Integer
        Public mintCd As Integer
        Public mstrBumon_Name As String = ""

        Public Function fncBumon_Check() As Boolean
            Return FncName(mstrBumon_Name, mcnnMate, "SELECT bumon_nm FROM bumon WHERE kaisya = :k AND bumon_cd = :c", "k", mintKaisya, "c", mintCd)
        End Function
    End Class
End Namespace

Namespace clsSYOHN
    Public Class mclsSYOHN
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        ''' <summary>The other-names value (main 999, sub 40): not 0 when products are kept per store.</summary>
        Public mintSyohnTenpoLock As Integer
        Public mintKaisya As Integer
        Public mintTenpo As Integer
        Public mlngCd As Long
        Public mstrSyohn_Name As String = ""

        ''' <summary>Reads the product name; the store counts only under the store lock (else store 0).</summary>
        Public Function fncSyohn_Check() As Boolean
            Return FncName(mstrSyohn_Name, mcnnMate, "SELECT syohn_nm FROM syohn WHERE kaisya = :k AND tenpo = :t AND jan = :c",
                                             "k", mintKaisya, "t", If(mintSyohnTenpoLock <> 0, mintTenpo, 0), "c", mlngCd)
        End Function
    End Class
End Namespace

Namespace clsSNAME
    Public Class mclsSNAME
        Public Structure SNAME項目
            Dim mintKAISYA As Integer
            Dim mintMAIN As Integer
            Dim mlngSUB As Long
            Dim mdecVALUE1 As Decimal
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjCommDB As clsCommDB.mclsCommDB
        Public mudtSNAME(0) As SNAME項目
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String = ""

        ''' <summary>Reads value 1 of the row keyed in mudtSNAME(0); False when there is none.</summary>
        Public Function fncその他名_get() As Boolean
            Dim objValue As Object = FncFirst(mcnnMate, "SELECT value1 FROM sname WHERE kaisya = :k AND main = :m AND sub = :s",
                                              "k", mudtSNAME(0).mintKAISYA, "m", mudtSNAME(0).mintMAIN, "s", mudtSNAME(0).mlngSUB)
            If objValue Is Nothing Then Return False
            mudtSNAME(0).mdecVALUE1 = CDec(objValue)
            Return True
        End Function

        Public Function fncSname_Check() As Boolean
            Return FncName(mstrSname_Name, mcnnMate, "SELECT sname_nm FROM sname WHERE kaisya = :k AND main = :m AND sub = :s",
                                             "k", mintKaisya, "m", mintMain, "s", mlngSub)
        End Function
    End Class
End Namespace

Namespace clsSYSTM
    Public Class mclsSYSTM
        Public Structure SYSTM項目
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer
            Dim mintSIME As Integer
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mudtSYSTM(0) As SYSTM項目

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTM項目
        End Sub

        ''' <summary>Reads 期首 and 締日 of company mudtSYSTM(0).mintKAISYA.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = FncSelect(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = :k", "k", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("hajime"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("sime"))
            Return True
        End Function
    End Class
End Namespace

Namespace clsKMF
    Public Class mclsKMF
        Public Structure KMF項目
            Dim mintKAISYA As Integer
            Dim mlngCD As Long
        End Structure

        Public mcnnMate As OracleConnection
        Public mobjCommDB As clsCommDB.mclsCommDB
        Public mudtKMF(0) As KMF項目
        ''' <summary>The customer's closing days in slot order (1 to 4): 1-31, 99 month end, 0 none.</summary>
        Public mintSime_date(4) As Integer
        Public mintKaisya As Integer
        Public mlngCd As Long
        Public mstrKmf_Name As String = ""

        Public Function fncKmf_Check() As Boolean
            Return FncName(mstrKmf_Name, mcnnMate, "SELECT kmf_nm FROM kmf WHERE kaisya = :k AND kmf_cd = :c", "k", mintKaisya, "c", mlngCd)
        End Function

        ''' <summary>
        ''' Empties dtb and fills its column TOKUI with the company's customers whose code lies in
        ''' lngFrom to lngTo and one of whose closing days lies in intSimeFrom to intSimeTo.
        ''' </summary>
        Public Function Fnc顧客売掛範囲取得_CCD(dtb As DataTable, lngFrom As Long, lngTo As Long, intSimeFrom As Integer, intSimeTo As Integer) As Boolean
            Try
                dtb.Clear()
                dtb.Merge(FncSelect(mcnnMate, "SELECT kmf_cd AS tokui FROM kmf WHERE kaisya = :k AND kmf_cd BETWEEN :f AND :t" &
                                    " AND (sime1 BETWEEN :sf AND :st OR sime2 BETWEEN :sf AND :st OR sime3 BETWEEN :sf AND :st OR sime4 BETWEEN :sf AND :st)" &
                                    " ORDER BY kmf_cd", "k", mintKaisya, "f", lngFrom, "t", lngTo, "sf", intSimeFrom, "st", intSimeTo))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub sub顧客_Clear_All()
            mudtKMF(0) = New KMF項目
            Array.Clear(mintSime_date, 0, mintSime_date.Length)
        End Sub

        ''' <summary>
        ''' Reads the closing days of customer mudtKMF(0) into mintSime_date and answers the slot
        ''' whose closing day is intSime (0 when none).
        ''' </summary>
        Public Function Fnc締日のチェック(intSime As Integer) As Integer
            Dim dtb As DataTable = FncSelect(mcnnMate, "SELECT sime1, sime2, sime3, sime4 FROM kmf WHERE kaisya = :k AND kmf_cd = :c",
                                             "k", mudtKMF(0).mintKAISYA, "c", mudtKMF(0).mlngCD)
            If dtb.Rows.Count = 0 Then Return 0
            For intI As Integer = 1 To 4
                mintSime_date(intI) = CInt(dtb.Rows(0)(intI - 1))
            Next
            For intI As Integer = 1 To 4
                If mintSime_date(intI) = intSime Then Return intI
            Next
            Return 0
        End Function
    End Class
End Namespace
