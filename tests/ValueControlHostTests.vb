Imports MIDETRA.DTM.PrivateFunctions.ParameterControl

Public Class ValueControlHostTests

  <Fact>
  Public Sub TextBoxEditsText()
    ' With these arguments, typed text is expected to come back upper-cased. The second host
    ' below, built with the other arguments, is a password box that keeps the case.
    Dim lHost As New TextBoxControlHost(False, True)
    Dim lEdits As Integer
    Dim lEnds As New List(Of Boolean)
    AddHandler lHost.ValueEdited, Sub() lEdits += 1
    AddHandler lHost.EndEdit, Sub(sender, e) lEnds.Add(e.Cancel)

    Using lForm As Form = Ui.Shown(lHost.Ctl)
      lHost.SetValue("set")
      ' SetValue never raises ValueEdited. Only typing does, once for each character, so "ab"
      ' gives 2.
      Assert.Equal(0, lEdits)

      lHost.SetValue(Nothing)
      Ui.Type(lHost.Ctl, "ab")
      Assert.Equal("AB", lHost.GetValue())
      Assert.Equal(2, lEdits)

      Ui.Press(lHost.Ctl, Keys.Enter)
      Ui.Press(lHost.Ctl, Keys.Escape)
      Ui.Press(lHost.Ctl, Keys.A)
      ' Enter ends the edit with Cancel False, Escape ends it with Cancel True, and any other key
      ' ends nothing.
      Assert.Equal(New Boolean() {False, True}, lEnds)

      lHost.SetSelected()
      ' SetSelected selects the whole text "AB", which is two characters.
      Assert.Equal(2, DirectCast(lHost.Ctl, TextBox).SelectionLength)
      Assert.True(DirectCast(lHost.Ctl, TextBox).HideSelection)
    End Using

    Dim lPassword As New TextBoxControlHost(True, False)
    Using lForm As Form = Ui.Shown(lPassword.Ctl)
      Ui.Type(lPassword.Ctl, "ab")
      Assert.Equal("ab", lPassword.GetValue())
      Assert.True(DirectCast(lPassword.Ctl, TextBox).UseSystemPasswordChar)
    End Using
  End Sub

  <Fact>
  Public Sub TextBoxLockIsReadOnlyUnlessEditable()
    Dim lHost As New TextBoxControlHost(False, False)
    Dim lBox As TextBox = DirectCast(lHost.Ctl, TextBox)

    lHost.SetLocked(PreEditState.peLocked)
    Assert.True(lBox.ReadOnly)
    ' A locked text box stays enabled and becomes read-only only, whereas the check box below is
    ' disabled when locked.
    Assert.True(lBox.Enabled)
    lHost.SetLocked(PreEditState.peEditable)
    Assert.False(lBox.ReadOnly)
  End Sub

  <Fact>
  Public Sub CheckBoxMapsTwoValues()
    Dim lHost As New CheckBoxControlHost()
    Dim lEdits As Integer
    AddHandler lHost.ValueEdited, Sub() lEdits += 1

    ' SetValue("on") checks the box and "off" unchecks it, while the empty entry is not treated as
    ' either state.
    lHost.SetValueList(New String() {"", "off", "on"})
    lHost.SetValue("on")
    Assert.True(DirectCast(lHost.Ctl, CheckBox).Checked)
    lHost.SetValue("off")
    Assert.Equal("off", lHost.GetValue())
    Assert.Equal(0, lEdits)

    Using lForm As Form = Ui.Shown(lHost.Ctl)
      Ui.Click(lHost.Ctl)
      Assert.Equal("on", lHost.GetValue())
      Assert.Equal(1, lEdits)
    End Using

    ' A one-entry list is expected to leave "off" in place, {"no", ""} makes the unchecked state
    ' read "no", and an unlisted value such as "anything" checks the box.
    lHost.SetValueList(New String() {"yes"})
    lHost.SetValue("")
    Assert.Equal("off", lHost.GetValue())
    lHost.SetValueList(New String() {"no", ""})
    Assert.Equal("no", lHost.GetValue())
    lHost.SetValue("anything")
    Assert.Equal("on", lHost.GetValue())
  End Sub

  <Fact>
  Public Sub LabelShowsValue()
    Dim lHost As New LabelControlHost()
    Dim lClicks As Integer
    AddHandler lHost.Click, Sub() lClicks += 1

    lHost.SetValue("A & B")
    Assert.Equal("A & B", lHost.GetValue())
    ' Mnemonics are off, so the "&" shows as written and is not taken as an access key.
    Assert.False(DirectCast(lHost.Ctl, Label).UseMnemonic)
    Using lForm As Form = Ui.Shown(lHost.Ctl)
      Ui.Click(lHost.Ctl)
    End Using
    Assert.Equal(1, lClicks)
  End Sub

  <Fact>
  Public Sub ButtonIsCommand()
    Dim lHost As New ButtonControlHost()
    Dim lClicks As Integer
    AddHandler lHost.Click, Sub() lClicks += 1

    Using lForm As Form = Ui.Shown(lHost.Ctl)
      ' The space that measures an empty caption is taken away again.
      Assert.Equal("", lHost.GetValue())
      Ui.Click(lHost.Ctl)
    End Using
    Assert.Equal(1, lClicks)
  End Sub

  <Fact>
  Public Sub EveryHostEditsLocksAndSizes()
    Dim lFirst As New TextBoxControlHost(False, False)
    Dim lSecond As New CheckBoxControlHost()
    Dim lLabel As New LabelControlHost()
    Dim lEvents As New List(Of String)
    AddHandler lFirst.StartEdit, Sub() lEvents.Add("start")
    AddHandler lFirst.EndEdit, Sub(sender, e) lEvents.Add("end " & e.Cancel)

    Using lForm As Form = Ui.Shown(lFirst.Ctl, lSecond.Ctl)
      lFirst.Ctl.Focus()
      lSecond.Ctl.Focus()
    End Using
    ' Focus entering the first host raises StartEdit, and focus moving to the second host raises
    ' EndEdit with Cancel False.
    Assert.Equal(New String() {"start", "end False"}, lEvents)

    lSecond.SetLocked(PreEditState.peLocked)
    Assert.False(lSecond.Ctl.Enabled)
    lSecond.SetLocked(PreEditState.peEditable)
    Assert.True(lSecond.Ctl.Enabled)

    Dim lToolTip As New ToolTip()
    lLabel.SetToolTip(lToolTip, "Help")
    Assert.Equal("Help", lToolTip.GetToolTip(lLabel.Ctl))
    Assert.Throws(Of ArgumentNullException)(Sub() lLabel.SetToolTip(Nothing, "x"))

    ' A label has a fixed minimum size of 40 × 20, whereas the check box's minimum width is its
    ' preferred width.
    Assert.Equal(40, lLabel.GetMinimumWidth())
    Assert.Equal(20, lLabel.GetMinimumHeight())
    Assert.Equal(lSecond.Ctl.PreferredSize.Width, lSecond.GetMinimumWidth())
  End Sub

End Class
