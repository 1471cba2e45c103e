Imports MIDETRA.DTM.PrivateFunctions.ParameterControl

''' <summary>
''' Example caller: puts each control on a form as the parameter editor would and writes every
''' event that they raise to standard output, one line each.
''' </summary>
Module Program

  Private Sub Report(ByVal aName As String, ByVal aEvent As String, ByVal aValue As String)
    Console.WriteLine(aName & " " & aEvent & ": " & aValue)
  End Sub

  Private Sub Watch(ByVal aName As String, ByVal aHost As ValueControlHostBase, ByVal aForm As Form, ByVal aTop As Integer)
    AddHandler aHost.StartEdit, Sub() Report(aName, "StartEdit", aHost.GetValue())
    AddHandler aHost.ValueEdited, Sub() Report(aName, "ValueEdited", aHost.GetValue())
    AddHandler aHost.EndEdit, Sub(sender, e) Report(aName, "EndEdit Cancel=" & e.Cancel, aHost.GetValue())
    AddHandler aHost.Click, Sub() Report(aName, "Click", aHost.GetValue())
    aHost.Ctl.Name = aName
    aHost.Ctl.Location = New Point(10, aTop)
    aHost.Ctl.Width = Math.Max(200, aHost.GetMinimumWidth())
    aForm.Controls.Add(aHost.Ctl)
  End Sub

  <STAThread>
  Sub Main()
    Dim lForm As New Form()
    Dim lToolTip As New ToolTip()
    Dim lToggle As New ToggleControl()
    Dim lText As New TextBoxControlHost(False, False)
    Dim lCheck As New CheckBoxControlHost()
    Dim lLabel As New LabelControlHost()
    Dim lButton As New ButtonControlHost()
    Dim lLocked As Boolean = False

    lForm.Text = "Parameter controls"
    lForm.ClientSize = New Size(220, 200)

    lToggle.Name = "Toggle"
    lToggle.Labels = New String() {"Low", "Medium", "High"}
    lToggle.Values = New String() {"L", "M", "H"}
    lToggle.SetToolTip(lToolTip, "Choose a level")
    lToggle.Bounds = New Rectangle(10, 10, 200, lToggle.Height)
    AddHandler lToggle.ValueChanged, Sub() Report(lToggle.Name, "ValueChanged", lToggle.Value)

    lCheck.SetValueList(New String() {"off", "on"})
    lLabel.SetValue("Fish & Chips")
    lButton.SetValue("Lock")
    Watch("TextBox", lText, lForm, 70)
    Watch("CheckBox", lCheck, lForm, 100)
    Watch("Label", lLabel, lForm, 130)
    Watch("Button", lButton, lForm, 160)
    ' Added last, so that the text box and not a radio button takes the focus at the start.
    lForm.Controls.Add(lToggle)

    ' The button switches the other controls between locked and editable.
    AddHandler lButton.Click,
      Sub()
        lLocked = Not lLocked
        For Each lHost As ValueControlHostBase In New ValueControlHostBase() {lText, lCheck, lLabel}
          lHost.SetLocked(If(lLocked, PreEditState.peLocked, PreEditState.peEditable))
        Next
        lToggle.IsReadonly = lLocked
        lButton.SetValue(If(lLocked, "Unlock", "Lock"))
      End Sub

    Application.Run(lForm)
  End Sub

End Module
