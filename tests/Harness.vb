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
        Return New UiStep With {.Wait = Function() FncOpen(Of T)() IsNot Nothing, .Run = Sub() act(FncOpen(Of T)())}
    End Function

    Friend Function FncOpen(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).LastOrDefault
    End Function

    ''' <summary>A step that closes the next message box and keeps its text.</summary>
    Friend Function CloseMessage() As UiStep
        Return New UiStep With {.Wait = Function() FncMessageBox() IsNot Nothing,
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
                           AddHandler tmr.Tick, Sub()
                                                    If queSteps.Count = 0 OrElse gFrmプリント範囲 Is Nothing OrElse Not gFrmプリント範囲.Visible OrElse
                                                       Not queSteps.Peek.Wait() Then Exit Sub
                                                    Try
                                                        queSteps.Dequeue.Run()
                                                    Catch ex As Exception
                                                        If errRun Is Nothing Then errRun = ex
                                                        queSteps.Clear()
                                                        For Each frm As Form In Application.OpenForms.Cast(Of Form).Reverse.ToList
                                                            frm.Close()
                                                        Next
                                                    End Try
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

    ''' <summary>Types a range into an item's boxes.</summary>
    Friend Sub subRange(txtFrom As TextBox, txtTo As TextBox, strFrom As String, strTo As String)
        txtFrom.Text = strFrom
        If txtTo IsNot Nothing Then txtTo.Text = strTo
    End Sub

End Module
