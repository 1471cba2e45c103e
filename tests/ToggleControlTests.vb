''' <summary>
''' Checks what ToggleControl is expected to do with its Labels and Values lists: one radio button
''' per entry, a checked button that follows Value, and ValueChanged raised on each change. Each
''' test builds a fresh control and reads its buttons back through Buttons. Some tests show it on a
''' form, so that clicks go through the window procedure, while others work on the control alone.
''' The expected heights are 18 pixels for each button.
''' </summary>
Public Class ToggleControlTests

  ''' <summary>
  ''' Returns the radio buttons in child-control order, so index i is expected to be the button for
  ''' the i-th label and value.
  ''' </summary>
  Private Shared Function Buttons(ByVal aToggle As ToggleControl) As RadioButton()
    Return aToggle.Controls.OfType(Of RadioButton)().ToArray()
  End Function

  <Fact>
  Public Sub ChoosesOneOfLabelledValues()
    Dim lToggle As New ToggleControl()
    Dim lChanges As Integer
    AddHandler lToggle.ValueChanged, Sub() lChanges += 1

    lToggle.Values = New String() {"a", "b", ""}
    lToggle.Labels = New String() {"Alpha", "", "Gamma"}
    ' The text box takes the focus when the form is shown, so that no button is checked by it.
    Using lForm As Form = Ui.Shown(New TextBox(), lToggle)
      Assert.Equal(New String() {"Alpha", "b", "Gamma"}, Buttons(lToggle).Select(Function(b) b.Text).ToArray())
      ' An empty label is expected to show its value ("b"), and an empty value is expected to be
      ' replaced by its index, so the third value reads "2".
      Assert.Equal(New String() {"a", "b", "2"}, lToggle.Values)

      lToggle.Value = "2"
      Assert.True(Buttons(lToggle)(2).Checked)
      ' Setting Value in code counts as one change, just as the later click counts as the second.
      Assert.Equal(1, lChanges)

      Ui.Click(Buttons(lToggle)(0))
      Assert.Equal("a", lToggle.Value)
      Assert.False(Buttons(lToggle)(2).Checked)
      Assert.Equal(2, lChanges)

      lToggle.Labels = New String() {"Alpha"}
      Assert.Equal(New String() {"Alpha"}, Buttons(lToggle).Select(Function(b) b.Text).ToArray())
      ' The new list is shorter, but its one button still matches Value "a", so it comes up
      ' checked.
      Assert.True(Buttons(lToggle)(0).Checked)
    End Using
  End Sub

  <Fact>
  Public Sub ValueIsKeptWhenNoButtonMatchesAndAppliedToNewButtons()
    Dim lToggle As New ToggleControl()

    ' The value is set before any button exists and is expected to be applied once Values supplies
    ' a matching entry.
    lToggle.Value = "b"
    lToggle.Values = New String() {"a", "b"}
    Assert.True(Buttons(lToggle)(1).Checked)

    ' A value that matches no button is still kept as the value, and every button is left
    ' unchecked.
    lToggle.Value = "z"
    Assert.Equal("z", lToggle.Value)
    Assert.DoesNotContain(Buttons(lToggle), Function(b) b.Checked)
  End Sub

  <Fact>
  Public Sub EqualListChangesNothing()
    Dim lToggle As New ToggleControl()

    lToggle.Labels = New String() {"A", "B"}
    lToggle.Height = 100
    lToggle.Labels = New String() {"A", "B"}
    ' An equal list must not rebuild or lay out the buttons again, so the manual height of 100
    ' survives.
    Assert.Equal(100, lToggle.Height)

    lToggle.Labels = New String() {"A", "X"}
    ' A changed list lays out again: two buttons at 18 pixels each give 36.
    Assert.Equal(36, lToggle.Height)
    Assert.Equal("X", Buttons(lToggle)(1).Text)

    lToggle.Labels = Nothing
    Assert.Null(lToggle.Labels)
    Assert.Empty(Buttons(lToggle))
  End Sub

  <Fact>
  Public Sub Presentation()
    Dim lToggle As New ToggleControl()
    Dim lToolTip As New ToolTip()

    lToggle.Labels = New String() {"A", "B"}
    lToggle.SetToolTip(lToolTip, "Pick one")
    lToggle.Labels = New String() {"A", "B", "C"}
    ' The tooltip was set when there were two buttons and is expected on the third button too,
    ' which is created later.
    Assert.All(Buttons(lToggle), Sub(b) Assert.Equal("Pick one", lToolTip.GetToolTip(b)))
    Assert.Throws(Of ArgumentNullException)(Sub() lToggle.SetToolTip(Nothing, "x"))
    Assert.Equal(54, lToggle.Height)

    lToggle.IsReadonly = True
    Assert.True(lToggle.IsReadonly)
    Assert.All(Buttons(lToggle), Sub(b) Assert.False(b.Enabled))
    lToggle.IsReadonly = False
    Assert.All(Buttons(lToggle), Sub(b) Assert.True(b.Enabled))

    lToggle.Labels = New String() {"A", "B", "C", "D"}
    ' Four labels need at least 4 × 18 = 72 pixels.
    Assert.True(lToggle.GetPreferredSize(Size.Empty).Height >= 72)
    lToggle.Labels = New String() {"A"}
    Assert.Equal(18, lToggle.Height)
  End Sub

End Class
