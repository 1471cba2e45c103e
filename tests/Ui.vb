Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Puts controls on a shown form and feeds them mouse and keyboard messages through their own
''' window procedure, as the user's input reaches them.
''' </summary>
Friend Module Ui

  Public Function Shown(ByVal ParamArray aControls As Control()) As Form
    Dim lForm As New Form()
    lForm.Controls.AddRange(aControls)
    lForm.Show()
    Return lForm
  End Function

  Private Sub Send(ByVal aControl As Control, ByVal aMessage As Integer, ByVal aWParam As Integer, ByVal aLParam As Integer)
    Dim lMessage As Message = Message.Create(aControl.Handle, aMessage, New IntPtr(aWParam), New IntPtr(aLParam))
    GetType(Control).GetMethod("WndProc", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(aControl, New Object() {lMessage})
  End Sub

  Public Sub Click(ByVal aControl As Control)
    Send(aControl, &H201, 1, &H50005)
    Send(aControl, &H202, 0, &H50005)
  End Sub

  Public Sub Type(ByVal aControl As Control, ByVal aText As String)
    For Each lChar As Char In aText
      Send(aControl, &H102, AscW(lChar), 0)
    Next
  End Sub

  Public Sub Press(ByVal aControl As Control, ByVal aKey As Keys)
    Send(aControl, &H100, aKey, 0)
  End Sub

End Module
