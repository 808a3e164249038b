Imports System.Collections.Concurrent
Imports System.Data.OracleClient
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Sub Main does (Application.Run of mFrmMT0904) on one UI thread and, once
''' the range screen is up, runs a test's steps there one after another, each when its form is open.
''' </summary>
Friend Module Harness

    Friend Class UiStep
        Friend Wait As Func(Of Boolean)
        Friend Run As Action
        ''' <summary>Runs while an earlier step still waits in a modal dialog (it acts on that dialog).</summary>
        Friend Nested As Boolean
    End Class

    Private ReadOnly mQueue As New BlockingCollection(Of Action)
    Private ReadOnly mThread As Thread = FncUiThread()
    ''' <summary>The program's folder as Application.StartupPath reports it inside the test host.</summary>
    Friend ReadOnly IniPath As String = Path.Combine(Application.StartupPath, "INI")
    Friend ReadOnly SettingsFile As String = Path.Combine(IniPath, "初期設定.xml")
    Friend ReadOnly ScreenFile As String = Path.Combine(IniPath, "MT0904_売掛元帳.xml")
    ''' <summary>Texts of the message boxes that the steps closed.</summary>
    Friend ReadOnly Messages As New List(Of String)
    Friend Program As mFrmMT0904

    Private Function FncUiThread() As Thread
        Dim thd As New Thread(Sub()
                                  For Each act As Action In mQueue.GetConsumingEnumerable()
                                      act()
                                  Next
                              End Sub) With {.IsBackground = True}
        thd.SetApartmentState(ApartmentState.STA)
        thd.Start()
        Return thd
    End Function

    ''' <summary>Puts back the shipped common settings and removes the screen definition.</summary>
    Friend Sub subFreshSettings()
        Directory.CreateDirectory(IniPath)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "INI", "初期設定.xml"), SettingsFile, True)
        File.Delete(ScreenFile)
    End Sub

    Friend Function Act(actStep As Action) As UiStep
        Return New UiStep With {.Wait = Function() True, .Run = actStep}
    End Function

    ''' <summary>A step that waits until a form of type T is open, then acts on it.</summary>
    Friend Function OnForm(Of T As Form)(act As Action(Of T)) As UiStep
        Return New UiStep With {.Wait = Function() FncOpen(Of T)() IsNot Nothing, .Run = Sub() act(FncOpen(Of T)()), .Nested = True}
    End Function

    Friend Function FncOpen(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    ''' <summary>A step that closes the next message box and keeps its text.</summary>
    Friend Function CloseMessage() As UiStep
        Return New UiStep With {.Wait = Function() FncMessageBox() IsNot Nothing, .Nested = True,
                              .Run = Sub()
                                         Dim frm As Form = FncMessageBox()
                                         Messages.Add(CStr(frm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                                         frm.Close()
                                     End Sub}
    End Function

    Private Function FncMessageBox() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(frm) frm.GetType.Name = "MessageBoxForm")
    End Function

    ''' <summary>Runs the program through the steps, then presses F1 as a user closes it.</summary>
    Friend Sub RunProgram(ParamArray steps() As UiStep)
        Dim errRun As Exception = Nothing
        Dim evtDone As New ManualResetEventSlim
        Messages.Clear()
        mQueue.Add(Sub()
                       Dim tmr As New System.Windows.Forms.Timer With {.Interval = 100}
                       Try
                           subReset()
                           Program = New mFrmMT0904
                           Dim queSteps As New Queue(Of UiStep)(steps)
                           queSteps.Enqueue(Act(Sub() Program.gFrmプリント範囲_Out(1)))
                           Dim intBusy As Integer = 0
                           ' Each step runs outside the tick, so that the timer goes on ticking while
                           ' a step waits in a modal dialog.
                           AddHandler tmr.Tick, Sub()
                                                    If queSteps.Count = 0 OrElse Not queSteps.Peek.Wait() Then Exit Sub
                                                    If Not queSteps.Peek.Nested AndAlso (intBusy > 0 OrElse Not gFrmプリント範囲.Visible) Then Exit Sub
                                                    Dim stpNow As UiStep = queSteps.Dequeue
                                                    intBusy += 1
                                                    Program.BeginInvoke(New MethodInvoker(
                                                        Sub()
                                                            Try
                                                                stpNow.Run()
                                                            Catch ex As Exception
                                                                If errRun Is Nothing Then errRun = ex
                                                                queSteps.Clear()
                                                                For Each frm As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
                                                                    frm.Close()
                                                                Next
                                                            Finally
                                                                intBusy -= 1
                                                            End Try
                                                        End Sub))
                                                End Sub
                           tmr.Start()
                           Application.Run(Program)
                       Catch ex As Exception
                           If errRun Is Nothing Then errRun = ex
                       Finally
                           tmr.Dispose()
                           evtDone.Set()
                       End Try
                   End Sub)
        Assert.True(evtDone.Wait(TimeSpan.FromMinutes(3)), "the program did not close")
        If errRun IsNot Nothing Then Throw New Exception(errRun.Message, errRun)
    End Sub

    ''' <summary>The module state that a closed program leaves behind, as a fresh process has it.</summary>
    Private Sub subReset()
        mcnnMate = New OracleConnection()
        gobjCommDB = New clsCommDB.mclsCommDB()
        gobjTenpo = New clsTENPO.mclsTENPO()
        gobjBumon = New clsBUMON.mclsBUMON
        gobjSystm = New clsSYSTM.mclsSYSTM
        gobjSname = New clsSNAME.mclsSNAME
        gFrmMs_Get = New frmMASTER_GET.mfrmMASTER_GET
        gFrm買掛売掛明細 = New Frm買掛売掛明細.mFrm買掛売掛明細
        gFrmプリント範囲 = New Frmプリント範囲.mFrmプリント範囲
        gdtbMain = New DataTable
    End Sub

    ''' <summary>Clicks the range screen's button of key intKey (13 is Shift+F1, 17 Shift+F5).</summary>
    Friend Sub subPress(intKey As Integer)
        gFrmプリント範囲.CntFP.Controls.OfType(Of Button).Single(Function(btn) CInt(btn.Tag) = intKey).PerformClick()
    End Sub

    ''' <summary>Presses Enter in an entry box.</summary>
    Friend Sub subEnter(txt As TextBox)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(txt, {New KeyEventArgs(Keys.Enter)})
    End Sub

    ''' <summary>Fills the ranges and ticks the boxes as a user does before an output key.</summary>
    Friend Function Ranges(strKyakuFrom As String, strKyakuTo As String, strDateFrom As String, strDateTo As String,
                           Optional strMonth As String = "0", Optional strSime As String = "0",
                           Optional blnItemTenpo As Boolean = True, Optional blnAllTenpo As Boolean = True,
                           Optional blnItem As Boolean = True) As UiStep
        Return Act(Sub()
                       With gFrmプリント範囲
                           .txt得意先From.Text = strKyakuFrom
                           .txt得意先To.Text = strKyakuTo
                           .txt日付From.Text = strDateFrom
                           .txt日付To.Text = strDateTo
                           .txt年月From.Text = strMonth
                           .txtレポートFrom.Text = strSime
                           .chk1_1.Checked = blnItemTenpo
                           .chk1_2.Checked = blnAllTenpo
                           .chk2_1.Checked = blnItem
                       End With
                   End Sub)
    End Function

    ''' <summary>Rows of the built ledger, as "TENPO KYAKUCD TYPE SDATE DENP KUBN KUBNNM JANNM URIAGE HENPIN NYUKIN ZAN".</summary>
    Friend Function LedgerRows() As List(Of String)
        Return gdtbMain.Rows.Cast(Of DataRow).Select(Function(row) String.Join(" ", {"TENPO", "KYAKUCD", "TYPE", "SDATE", "DENP", "KUBN", "KUBNNM",
                                                          "JANNM", "URIAGE", "HENPIN", "NYUKIN", "ZAN"}.Select(Function(col) row(col).ToString))).ToList
    End Function

    ''' <summary>A step that, once the report form shows its pages, keeps their texts (line by line) and closes it.</summary>
    Friend Function ReadReport(lstPages As List(Of String)) As UiStep
        Return New UiStep With {.Wait = Function() FncViewer() IsNot Nothing AndAlso FncViewer().Document IsNot Nothing, .Nested = True,
                                .Run = Sub()
                                           Dim doc = FncViewer().Document
                                           For Each pag In doc.Pages
                                               lstPages.Add(String.Join("|", pag.Items.Where(Function(itm) itm.Kind = 0 AndAlso itm.Text <> "").
                                                                OrderBy(Function(itm) Math.Round(itm.Y, 1)).ThenBy(Function(itm) itm.X).Select(Function(itm) itm.Text)))
                                           Next
                                           FncOpen(Of mFrmRptPrint)().Close()
                                       End Sub}
    End Function

    Private Function FncViewer() As DataDynamics.ActiveReports.Viewer.Viewer
        Return FncOpen(Of mFrmRptPrint)()?.Controls.OfType(Of DataDynamics.ActiveReports.Viewer.Viewer).FirstOrDefault
    End Function

    ''' <summary>A step that answers the next save dialog with strFile, or cancels it when strFile is Nothing.</summary>
    Friend Function SaveAs(strFile As String, Optional actSeen As Action(Of Form) = Nothing) As UiStep
        Return New UiStep With {.Wait = Function() FncFileDialog() IsNot Nothing, .Nested = True,
                                .Run = Sub()
                                           Dim frm As Form = FncFileDialog()
                                           actSeen?.Invoke(frm)
                                           Dim ctls As List(Of Control) = FncAll(frm)
                                           If strFile Is Nothing Then
                                               ctls.OfType(Of Button).First(Function(btn) btn.Text.Contains("Cancel")).PerformClick()
                                           Else
                                               ctls.OfType(Of ComboBox).First(Function(cmb) cmb.DropDownStyle = ComboBoxStyle.DropDown).Text = strFile
                                               ctls.OfType(Of Button).First(Function(btn) btn.Text.Contains("Save")).PerformClick()
                                           End If
                                       End Sub}
    End Function

    Private Function FncFileDialog() As Form
        Return Application.OpenForms.Cast(Of Form).LastOrDefault(Function(frm) FncAll(frm).OfType(Of Button).Any(Function(btn) btn.Text.Contains("Save")))
    End Function

    Private Function FncAll(ctl As Control) As List(Of Control)
        Dim lst As New List(Of Control)
        For Each child As Control In ctl.Controls
            lst.Add(child)
            lst.AddRange(FncAll(child))
        Next
        Return lst
    End Function

End Module
