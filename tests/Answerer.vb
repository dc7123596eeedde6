Imports System.Reflection

''' <summary>
''' Answers the windows that the code under test opens while a test runs, as a user would: a
''' timer on the UI thread hands each newly shown window to the test. A message box's text is kept
''' in Messages and it is answered with the next of the given replies (OK when none are left);
''' any other window goes to the test's handler, which sets it up, clicks and closes it.
''' </summary>
Friend Class Answerer
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly m_Replies As Queue(Of DialogResult)
    Private ReadOnly m_OnForm As Action(Of Form)
    Private ReadOnly m_Seen As New HashSet(Of Form)
    Private ReadOnly m_Handled As New List(Of Form)
    Private m_Failure As Exception
    Private WithEvents m_Timer As New Timer With {.Interval = 50}

    Public Sub New(ByVal prmOnForm As Action(Of Form), ByVal ParamArray prmReplies() As DialogResult)
        m_OnForm = prmOnForm
        m_Replies = New Queue(Of DialogResult)(prmReplies)
        m_Seen.UnionWith(Application.OpenForms.Cast(Of Form))
        m_Timer.Start()
    End Sub

    Public Sub New(ByVal ParamArray prmReplies() As DialogResult)
        Me.New(Nothing, prmReplies)
    End Sub

    Private Sub m_Timer_Tick(sender As Object, e As EventArgs) Handles m_Timer.Tick
        For Each l_Form As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not l_Form.Visible OrElse Not m_Seen.Add(l_Form) Then Continue For
            If l_Form.GetType.Name = "MessageBoxForm" Then
                Messages.Add(CStr(l_Form.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(l_Form)))
                l_Form.DialogResult = If(m_Replies.Count > 0, m_Replies.Dequeue, DialogResult.OK)
            ElseIf m_OnForm IsNot Nothing Then
                ' Run outside the tick, so that message boxes the handler brings up are answered too.
                Dim l_Target As Form = l_Form
                m_Handled.Add(l_Form)
                l_Form.BeginInvoke(Sub()
                                       Try
                                           m_OnForm(l_Target)
                                       Catch ex As Exception
                                           ' A failed handler closes the window, so the test ends and reports it.
                                           m_Failure = ex
                                           l_Target.Close()
                                       End Try
                                   End Sub)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Dispose()
        ' The code leaves some closed dialogs undisposed; Mono's finalizer can't dispose an owned form.
        For Each l_Form As Form In Enumerable.Reverse(m_Handled)
            l_Form.Dispose()
        Next
        If m_Failure IsNot Nothing Then Throw New Exception("A window's handler failed", m_Failure)
    End Sub

End Class
