' Stand-in for the maker's shared library clsCommDB: the common settings, the database connection,
' the message master and the CSV/PDF file dialog and writer, written from the program's calls.
Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>The common settings file, INI\初期設定.xml (Shift_JIS). Every value is kept as text.</summary>
    Public Class Xml初期設定項目
        Public Xml会社 As String = "1"
        Public Xml店舗 As String = "0"
        Public Xml名称 As String = ""
        Public Xml端末 As String = "0"
        Public Xml端末名称 As String = ""
        Public Xml担当者 As String = "0"
        Public Xml複数起動 As String = "0"
        Public Xmlオラクル As String = ""
        Public XmlCSV_READ_PATH As String = ""
        Public XmlCSV_READ_PATHLast As String = ""
        Public XmlCSV_READ_Last As String = "0"
        Public XmlCSV_WRITE_PATH As String = ""
        Public XmlCSV_WRITE_PATHLast As String = ""
        Public XmlCSV_WRITE_Last As String = "0"
        Public XmlEXCEL_PATH As String = ""
        Public XmlPDF_PATH As String = ""
        Public XmlLOG_PATH As String = ""
        Public XmlLOG As String = ""
        Public Xml端末Level As String = "0"
        Public Xml担当Level As String = "0"
        Public XmlメンテMode As String = "0"
        Public Xml実行チェック As String = "0"
        Public XmlSuperPassWord As String = "0"
        Public XmlPrintNo As String = "0"
        Public Xml検索 As String = "0"
        Public Xml処理店舗 As String = "99999"
        Public Xmlプリンター As String = ""
        Public Xml週開始曜日 As String = "0"
        Public XmlTotalPage As String = "0"
    End Class

    Public Class mclsCommDB

        Public mstrPATH As String
        Public Xml初期設定 As New Xml初期設定項目
        Public mcnnMate As New OracleConnection()
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private ReadOnly mSerializer As New XmlSerializer(GetType(Xml初期設定項目))
        Private ReadOnly mShift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")

        Private ReadOnly Property mstr初期設定_File As String
            Get
                Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
            End Get
        End Property

        ''' <summary>Reads the common settings; False when the file is missing or broken.</summary>
        Public Function pfc共通開始(objForm As Object) As Boolean
            Try
                Using sr As New StreamReader(mstr初期設定_File, mShift_JIS)
                    Xml初期設定 = CType(mSerializer.Deserialize(sr), Xml初期設定項目)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the common settings back to their file.</summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(mstr初期設定_File, False, mShift_JIS)
                mSerializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate with the settings' connection string.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate.ConnectionString = Xml初期設定.Xmlオラクル
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Takes today's date and time from the database clock.</summary>
        Public Sub pfcGetSysdate()
            Dim strNow As String = FncFirst(mcnnMate, "SELECT to_char(localtimestamp, 'YYYYMMDDHH24MISS')")
            mintSYSDATE = CInt(strNow.Substring(0, 8))
            mintSYSDATE_Time = CInt(strNow.Substring(8))
        End Sub

        ''' <summary>Reads the first message numbered intFrom to intTo into mstrMsg_1; False when there is none.</summary>
        Public Function FncGET_MSG(intFrom As Integer, intTo As Integer) As Boolean
            Dim objMsg As Object = FncFirst(mcnnMate, "SELECT msg FROM msg WHERE msg_no BETWEEN :f AND :t ORDER BY msg_no", "f", intFrom, "t", intTo)
            If objMsg Is Nothing Then Return False
            mstrMsg_1 = CStr(objMsg)
            Return True
        End Function

        ''' <summary>
        ''' Asks for the output file. Status 0: chosen; 1: the name does not end in
        ''' mstrCSV_Write_Filter_Chk; 2: cancelled.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            Using dlg As New SaveFileDialog
                dlg.Title = mstrCSV_Write_Title
                dlg.InitialDirectory = mstrCSV_Write_Path
                dlg.FileName = mstrCSV_Write_Name
                dlg.Filter = mstrCSV_Write_Filter
                dlg.AddExtension = False
                If dlg.ShowDialog() <> DialogResult.OK Then
                    mintCSV_Write_Status = 2
                    Exit Sub
                End If
                mstrCSV_Write_File_Name = dlg.FileName
                mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                If dlg.FileName.EndsWith(mstrCSV_Write_Filter_Chk, StringComparison.OrdinalIgnoreCase) Then
                    mintCSV_Write_Status = 0
                Else
                    mintCSV_Write_Status = 1
                End If
            End Using
        End Sub

        ''' <summary>
        ''' Writes strText to mstrCSV_Write_File_Name in Shift_JIS: blnAppend False starts the file
        ''' with it, True adds it as a line. False when the file cannot be written.
        ''' </summary>
        Public Function pfcCSV_Write_Item(strPGMID As String, blnAppend As Boolean, strText As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, mShift_JIS)
                    sw.Write(strText)
                    If blnAppend Then sw.Write(vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
