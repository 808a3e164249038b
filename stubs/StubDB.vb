' Shared query helper of the stand-ins below: runs one parameterised SELECT on the PostgreSQL
' connection behind OracleConnection.
Imports System.Data.OracleClient

Friend Module StubDB

    ''' <summary>Runs strSql with the :name / value pairs given after it.</summary>
    Friend Function FncSelect(cnn As OracleConnection, strSql As String, ParamArray prms() As Object) As DataTable
        Dim dtb As New DataTable
        Dim cmd As New OracleCommand(strSql, cnn)
        For intI As Integer = 0 To UBound(prms) Step 2
            cmd.Parameters.Add(New OracleParameter(CStr(prms(intI)), prms(intI + 1)))
        Next
        Call New OracleDataAdapter(cmd).Fill(dtb)
        Return dtb
    End Function

    ''' <summary>The first column of the first row, or Nothing when there is none or the query fails.</summary>
    Friend Function FncFirst(cnn As OracleConnection, strSql As String, ParamArray prms() As Object) As Object
        Try
            Dim dtb As DataTable = FncSelect(cnn, strSql, prms)
            If dtb.Rows.Count = 0 Then Return Nothing
            Return dtb.Rows(0)(0)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>Reads a master's name into strName ("" when there is none); False when there is none.</summary>
    Friend Function FncName(ByRef strName As String, cnn As OracleConnection, strSql As String, ParamArray prms() As Object) As Boolean
        Dim objName As Object = FncFirst(cnn, strSql, prms)
        strName = If(objName Is Nothing, "", CStr(objName))
        Return objName IsNot Nothing
    End Function

End Module
