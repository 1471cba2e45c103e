Imports Microsoft.VisualBasic

''' <summary>
''' Constructs a new <see>ButtonControlHost</see> object.
''' </summary>
''' <remarks></remarks>
Friend Class ButtonControlHost
  Inherits ValueControlHostBase

  ''' <summary>
  ''' Wraps a Button and forwards its clicks as the host's Click event.
  ''' </summary>
  Public Sub New()
    MyBase.New(New System.Windows.Forms.Button())

    With DirectCast(Me.Ctl, System.Windows.Forms.Button)
      AddHandler .Click, AddressOf Me.ButtonClicked
      AddHandler .HandleCreated, AddressOf Me.ButtonHandleCreated
    End With
  End Sub

  ''' <summary>
  ''' Handles control clicks.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub ButtonClicked(ByVal sender As Object, ByVal e As EventArgs)
    OnClick(e)
  End Sub


  ''' <summary>
  ''' Handles button.HandleCreated events
  ''' </summary>
  ''' <param name="sender">Event originator</param>
  ''' <param name="e">Event arguments.</param>
  ''' <remarks></remarks>
  Private Sub ButtonHandleCreated(ByVal sender As Object, ByVal e As EventArgs)
    Dim btn As System.Windows.Forms.Button

    btn = DirectCast(Me.Ctl, System.Windows.Forms.Button)
    If btn.AutoSize = False Then
      Dim lText As String
      Dim lHeight As Integer

      lText = btn.Text
      ' The text is briefly set to a space so that PreferredSize gives one text line's height
      ' even for an empty caption. The original text is restored right afterwards.
      If lText.Length = 0 Then
        btn.Text = " "
      End If

      lHeight = btn.PreferredSize.Height

      If lText.Length = 0 Then
        btn.Text = lText
      End If

      ' The height is only ever increased here, so a taller size set by the layout is kept.
      If lHeight > btn.Height Then
        btn.Height = lHeight
      End If
    End If
  End Sub
End Class


''' <summary>
''' Constructs a <see>TextBoxControlHost</see> object.
''' </summary>
''' <remarks></remarks>
Friend Class TextBoxControlHost
  Inherits ValueControlHostBase

  ''' <summary>
  ''' Wraps a TextBox. aPassword masks input with the system password character, and aUpperCasing
  ''' forces typed text to upper case.
  ''' </summary>
  Public Sub New(ByVal aPassword As Boolean, ByVal aUpperCasing As Boolean)
    MyBase.New(New System.Windows.Forms.TextBox())

    With DirectCast(Me.Ctl, System.Windows.Forms.TextBox)
      .UseSystemPasswordChar = aPassword
      If aUpperCasing = True Then
        .CharacterCasing = CharacterCasing.Upper
      End If

      AddHandler .TextChanged, AddressOf Me.TextChanged
      AddHandler .KeyDown, AddressOf Me.KeyDown
    End With
  End Sub

  ''' <summary>
  ''' Handles Text.TextChanged events.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub TextChanged(ByVal sender As Object, ByVal e As EventArgs)
    ' Every keystroke raises ValueEdited, except while SetValue is running.
    OnValueEdited(e)
  End Sub

  ''' <summary>
  ''' Handles keypresses to allow edit finalisation.
  ''' </summary>
  ''' <param name="sender">Event originator.</param>
  ''' <param name="e">Event arguments.</param>
  ''' <remarks></remarks>
  Private Sub KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
    ' KeyData includes modifier keys, so only a plain Enter or Escape matches: Enter ends the
    ' edit and keeps the value, Escape ends it as cancelled. Handled stops the key from reaching
    ' the text box.
    Select Case e.KeyData
      Case Windows.Forms.Keys.Enter
        OnEndEdit(False)
        e.Handled = True
      Case Windows.Forms.Keys.Escape
        OnEndEdit(True)
        e.Handled = True
    End Select
  End Sub

  ''' <summary>
  ''' Sets the control to a locked state.
  ''' </summary>
  ''' <param name="aLockState">Lock state.</param>
  ''' <remarks></remarks>
  Public Overrides Sub SetLocked(ByVal aLockState As MIDETRA.DTM.PrivateFunctions.ParameterControl.PreEditState)
    With DirectCast(Me.Ctl, System.Windows.Forms.TextBox)
      ' A locked text box becomes read-only but stays enabled, unlike the base SetLocked. Only
      ' peEditable allows typing.
      .ReadOnly = (aLockState <> MIDETRA.DTM.PrivateFunctions.ParameterControl.PreEditState.peEditable)
    End With
  End Sub

  ''' <summary>
  ''' Selects all test.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overrides Sub SetSelected()
    Dim lbHideSelection As Boolean

    With DirectCast(Me.Ctl, System.Windows.Forms.TextBox)
      lbHideSelection = .HideSelection
      ' disable selection hiding is needed to highlight selected
      ' text when control gets focus.
      If .UseSystemPasswordChar = False Then
        .HideSelection = False
      End If
      .SelectAll()
      ' The caller's HideSelection setting is restored once the text is selected.
      .HideSelection = lbHideSelection
    End With
  End Sub
End Class


''' <summary>
''' Constructs a <see>LabelControlHost</see> object.
''' </summary>
''' <remarks></remarks>
Friend Class LabelControlHost
  Inherits ValueControlHostBase

  Public Sub New()
    MyBase.New(New System.Windows.Forms.Label())

    With DirectCast(Me.Ctl, System.Windows.Forms.Label)
      .Height = DefaultMinimumHeight
      ' Turned off so that an ampersand in a value is shown as typed and not taken as an access
      ' key.
      .UseMnemonic = False
      .TextAlign = ContentAlignment.MiddleLeft

      AddHandler .Click, AddressOf Me.LabelClicked
    End With
  End Sub

  ''' <summary>
  ''' Handles control clicks.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub LabelClicked(ByVal sender As Object, ByVal e As EventArgs)
    OnClick(e)
  End Sub

End Class


''' <summary>
''' Constructs a checkbox control.
''' </summary>
''' <remarks></remarks>
Friend Class CheckBoxControlHost
  Inherits ValueControlHostBase

  ''' <summary>
  ''' These defaults are the unchecked and checked values until SetValueList replaces them.
  ''' </summary>
  Private _Unchecked As String = "0"
  Private _Checked As String = "1"

  Public Sub New()
    MyBase.New(New System.Windows.Forms.CheckBox())

    With DirectCast(Me.Ctl, System.Windows.Forms.CheckBox)
      Dim lSize As Size

      ' set the checkbox to the minimal size, and
      ' center it horizontally and vertically.
      lSize = .PreferredSize
      ' Vertical offset centres the box in the default row height with integer division: a
      ' preferred height of 17 gives (20 - 17) \ 2 = 1.
      .Bounds = New System.Drawing.Rectangle(0, (DefaultMinimumHeight - lSize.Height) \ 2, lSize.Width, lSize.Height)
      .AutoSize = True

      ' add a space to the text of the checkbox.
      ' this is to make sure we can access the Height
      ' property, even though we don't want to show the
      ' caption text.
      ' .AutoSize = true causes the checkbox to be resized
      ' such that it contains the entire caption, so we cannot
      ' change the caption once the control is created. Therefore
      ' a (hopefully) unique string is used that should be unlikely
      ' to be the control caption.
      .Text = " "

      ' make it center its check symbol horizontally and vertically
      ' to line up with the other controls.
      .CheckAlign = ContentAlignment.MiddleCenter

      ' handle mouse clicks.
      AddHandler .CheckedChanged, AddressOf Me.CheckChanged
    End With
  End Sub

  ''' <summary>
  ''' Handles control clicks.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub CheckChanged(ByVal sender As Object, ByVal e As EventArgs)
    OnValueEdited(e)
  End Sub

  ''' <summary>
  ''' Sets the the two values that the checkbox can accept.
  ''' </summary>
  ''' <param name="aValueList">Array of values (or labels).</param>
  ''' <remarks></remarks>
  Public Overrides Sub SetValueList(ByVal aValueList As String())
    ' At least two entries are required, and empty entries are skipped. The first two non-empty
    ' entries become unchecked and checked. For example, {"", "off", "on"} gives off/on, while
    ' {"no", ""} replaces only the unchecked value.
    If aValueList IsNot Nothing AndAlso aValueList.Length >= 2 Then
      Dim lCount As Integer = 0
      For Each lValue As String In aValueList
        If lValue <> "" Then
          If lCount = 0 Then
            _Unchecked = lValue
            lCount += 1
          ElseIf lCount = 1 Then
            _Checked = lValue
            lCount += 1
          Else
            Exit For
          End If
        End If
      Next
    End If
  End Sub

  ''' <summary>
  ''' Returns the selected control value or an empty string if no value set.
  ''' </summary>
  ''' <returns>Selected value.</returns>
  ''' <remarks></remarks>
  Public Overrides Function GetValue() As String
    With DirectCast(Me.Ctl, System.Windows.Forms.CheckBox)
      If .Checked = True Then
        Return _Checked
      Else
        Return _Unchecked
      End If
    End With
  End Function

  ''' <summary>
  ''' Sets the control value.
  ''' </summary>
  ''' <param name="aValue">New value.</param>
  ''' <remarks></remarks>
  Protected Overrides Sub ClientSetValue(ByVal aValue As String)
    With DirectCast(Me.Ctl, System.Windows.Forms.CheckBox)
      ' Any non-empty value other than the unchecked value checks the box. For example, with
      ' defaults "x" checks it, and GetValue then returns "1", not "x".
      .Checked = (aValue <> "" AndAlso aValue <> _Unchecked)
    End With
  End Sub

  ''' <summary>
  ''' Gets the preferred minimum width of the control.
  ''' </summary>
  ''' <returns>Preferred minimum width.</returns>
  ''' <remarks></remarks>
  Public Overrides Function GetMinimumWidth() As Integer
    Return Me.Ctl.PreferredSize.Width
  End Function

End Class


''' <summary>
''' Base class for contained value controls. This class serves as an interface
''' between the <see>ParameterControl</see> and the particular edit
''' controls that are contained.
''' </summary>
''' <remarks></remarks>
Friend MustInherit Class ValueControlHostBase

  ''' <summary>
  ''' The wrapped control, set once in the constructor and never Nothing.
  ''' </summary>
  Private _Control As System.Windows.Forms.Control

  ''' <summary>
  ''' Prevents events from being fired when the value is modified 
  ''' internally.
  ''' </summary>
  ''' <remarks></remarks>
  Private _ValueSetting As Integer

  ''' <summary>
  ''' Constant used to separate index and value when using non-unique
  ''' values, but unique labels.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Const ValueListIndexSeparator As Char = ":"c

  ''' <summary>
  ''' The default minimum width of any value control.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Const DefaultMinimumWidth As Integer = 40

  ''' <summary>
  ''' Minimum suggested height to display a single line of text
  ''' in the default font.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Const DefaultMinimumHeight As Integer = 20

  ''' <summary>
  ''' Control click event.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event Click As EventHandler

  ''' <summary>
  ''' Edit start event.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event StartEdit As EventHandler

  ''' <summary>
  ''' Value change event.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event ValueEdited As EventHandler

  ''' <summary>
  ''' Edit end event.
  ''' </summary>
  ''' <remarks></remarks>
  Public Event EndEdit As PrivateFunctions.ParameterControl.CancelEventHandler

  ''' <summary>
  ''' Constructs a new <see>ValueControlHostBase</see> object.
  ''' </summary>
  ''' <param name="aControl">Control.</param>
  ''' <remarks></remarks>
  Protected Sub New(ByVal aControl As System.Windows.Forms.Control)
    If aControl Is Nothing Then
      Throw New ArgumentNullException("aControl")
    End If

    _Control = aControl
    ' Entering the control raises StartEdit, and leaving it raises EndEdit without cancel, so a
    ' focus change commits the edit.
    AddHandler _Control.Enter, AddressOf Me.Ctl_Enter
    AddHandler _Control.Leave, AddressOf Me.Ctl_Leave
  End Sub

  ''' <summary>
  ''' Handles the control enter event.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub Ctl_Enter(ByVal sender As Object, ByVal e As EventArgs)
    OnStartEdit()
  End Sub

  ''' <summary>
  ''' Handles the control leave event.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Private Sub Ctl_Leave(ByVal sender As Object, ByVal e As EventArgs)
    OnEndEdit(False)
  End Sub

  ''' <summary>
  ''' Raises the <see>Click</see> event.
  ''' </summary>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Protected Overridable Sub OnClick(ByVal e As EventArgs)
    RaiseEvent Click(Me, e)
  End Sub

  ''' <summary>
  ''' Raises the <see>StartEdit</see> event.
  ''' </summary>
  ''' <remarks></remarks>
  Protected Overridable Sub OnStartEdit()
    RaiseEvent StartEdit(Me, System.EventArgs.Empty)
  End Sub

  ''' <summary>
  ''' Raises the <see>ValueEdited</see> event.
  ''' </summary>
  ''' <param name="e">Event parameters.</param>
  ''' <remarks></remarks>
  Protected Overridable Sub OnValueEdited(ByVal e As EventArgs)
    ' Changes caused by SetValue are not reported as user edits.
    If IsSettingValue = False Then
      RaiseEvent ValueEdited(Me, e)
    End If
  End Sub

  ''' <summary>
  ''' Raises the <see>EndEdit</see> event
  ''' </summary>
  ''' <param name="abCancel">True to cancel edit.</param>
  ''' <remarks></remarks>
  Protected Overridable Sub OnEndEdit(ByVal abCancel As Boolean)
    ' EndEdit is also suppressed while a value is being set, so a focus change triggered by
    ' ClientSetValue does not end an edit.
    If IsSettingValue = False Then
      Dim e As PrivateFunctions.ParameterControl.CancelEventArgs = New PrivateFunctions.ParameterControl.CancelEventArgs()
      e.Cancel = abCancel
      RaiseEvent EndEdit(Me, e)
    End If
  End Sub

  ''' <summary>
  ''' Sets the value of the control.
  ''' </summary>
  ''' <param name="aValue">New value or empty string.</param>
  ''' <remarks></remarks>
  Protected Overridable Sub ClientSetValue(ByVal aValue As String)
    _Control.Text = aValue
  End Sub

  ''' <summary>
  ''' Returns the selected value or empty string.
  ''' </summary>
  ''' <returns>Selected value.</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetValue() As String
    Return _Control.Text
  End Function

  ''' <summary>
  ''' Sets the tooltip text.
  ''' </summary>
  ''' <param name="aToolTipCtl">Parent tooltip control.</param>
  ''' <param name="aCaption">Text to set.</param>
  ''' <remarks></remarks>
  Public Overridable Sub SetToolTip(ByVal aToolTipCtl As System.Windows.Forms.ToolTip, ByVal aCaption As String)
    If aToolTipCtl Is Nothing Then
      Throw New ArgumentNullException("aToolTipCtl")
    End If

    aToolTipCtl.SetToolTip(_Control, aCaption)
  End Sub

  ''' <summary>
  ''' Sets the control to a locked state disabling the control.
  ''' This function may be overridden in derived classes to customise
  ''' the locked state.
  ''' </summary>
  ''' <param name="aLockState"></param>
  ''' <remarks></remarks>
  Public Overridable Sub SetLocked(ByVal aLockState As PrivateFunctions.ParameterControl.PreEditState)
    ' The base version disables the control only for peLocked, and every other state enables it.
    _Control.Enabled = (aLockState <> PrivateFunctions.ParameterControl.PreEditState.peLocked)
  End Sub

  ''' <summary>
  ''' Sets the value list. This function may be overridden in
  ''' derived classes to modify the value list.
  ''' </summary>
  ''' <param name="aValueList">Array of valid values.</param>
  ''' <remarks></remarks>
  Public Overridable Sub SetValueList(ByVal aValueList() As String)
  End Sub

  ''' <summary>
  ''' Sets the maximum value length. This function may be overridden
  ''' in derived classes to modify the value list.
  ''' </summary>
  ''' <param name="aMaxLength">Maximum value length to set.</param>
  ''' <remarks></remarks>
  Public Overridable Sub SetValueMaxLength(ByVal aMaxLength As Integer)
  End Sub

  ''' <summary>
  ''' Returns the preferred minimum width of the control.
  ''' </summary>
  ''' <returns>Preferred minimum width.</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetMinimumWidth() As Integer
    Return ValueControlHostBase.DefaultMinimumWidth
  End Function

  ''' <summary>
  ''' Returns the preferred minimum height of the control.
  ''' </summary>
  ''' <returns>Preferred minimum height.</returns>
  ''' <remarks></remarks>
  Public Overridable Function GetMinimumHeight() As Integer
    Return ValueControlHostBase.DefaultMinimumHeight
  End Function

  ''' <summary>
  ''' Selects the current value within the control.
  ''' </summary>
  ''' <remarks></remarks>
  Public Overridable Sub SetSelected()
  End Sub

  ''' <summary>
  ''' Sets the value of the control. This function takes care
  ''' of resetting internal flags and preventing events and
  ''' passing through to the virtual setvalue functions.
  ''' </summary>
  ''' <param name="aValue">Value to be set.</param>
  ''' <remarks></remarks>
  Public Sub SetValue(ByVal aValue As String)
    _ValueSetting += 1
    Try
      ' Nothing is passed to ClientSetValue as an empty string, so overrides never receive
      ' Nothing.
      If aValue Is Nothing Then
        aValue = String.Empty
      End If

      ClientSetValue(aValue)
    Finally
      _ValueSetting -= 1
    End Try
  End Sub

  ''' <summary>
  ''' Returns if a value is in the process of being set. This
  ''' property is used to prevent triggering extra events during
  ''' value assignment.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Protected ReadOnly Property IsSettingValue() As Boolean
    Get
      Return _ValueSetting > 0
    End Get
  End Property

  ''' <summary>
  ''' Returns the underlying control.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property Ctl() As System.Windows.Forms.Control
    Get
      Return _Control
    End Get
  End Property

End Class
