Imports Ex.SecViewer

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Answers modal dialogs that the program shows while a test runs: a WinForms timer on the test
''' thread ticks inside the dialog's own message loop and hands each open form of type T to
''' answer once.
''' </summary>
Public Class ModalHelper
    Implements IDisposable

    Private ReadOnly tmr As New Timer With {.Interval = 50}
    Private ReadOnly seen As New List(Of Form)
    ''' <summary>The message texts of the DlgMsgBox boxes answered so far.</summary>
    Public ReadOnly Messages As New List(Of String)

    Private Sub New(ByVal answer As Func(Of Form, Boolean))
        ' The answer runs after the tick returns, so a dialog it opens is answered by a later tick.
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                     If Not seen.Contains(f) AndAlso f.Visible Then
                                         seen.Add(f)
                                         Dim frm As Form = f
                                         f.BeginInvoke(New MethodInvoker(Sub() If Not answer(frm) Then seen.Remove(frm)))
                                     End If
                                 Next
                             End Sub
        tmr.Start()
    End Sub

    ''' <summary>
    ''' Closes every DlgMsgBox with the given result and every form of type T with tResult.
    ''' </summary>
    Public Shared Function Answer(ByVal msgResult As DialogResult) As ModalHelper
        Dim h As ModalHelper = Nothing
        h = New ModalHelper(Function(f)
                                If TypeOf f Is DlgMsgBox Then
                                    h.Messages.Add(CType(f, DlgMsgBox).LblMsg.Text)
                                    f.DialogResult = msgResult
                                    Return True
                                End If
                                Return False
                            End Function)
        Return h
    End Function

    ''' <summary>
    ''' Calls act on the first visible form of type T (and closes DlgMsgBox boxes with OK).
    ''' </summary>
    Public Shared Function Handle(Of T As Form)(ByVal act As Action(Of T)) As ModalHelper
        Dim h As ModalHelper = Nothing
        h = New ModalHelper(Function(f)
                                If TypeOf f Is T Then
                                    act(CType(f, T))
                                    Return True
                                ElseIf TypeOf f Is DlgMsgBox Then
                                    h.Messages.Add(CType(f, DlgMsgBox).LblMsg.Text)
                                    f.DialogResult = DialogResult.OK
                                    Return True
                                End If
                                Return False
                            End Function)
        Return h
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        tmr.Stop()
        tmr.Dispose()
    End Sub
End Class
