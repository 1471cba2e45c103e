Imports System.ComponentModel

''' <summary>
''' Control to edit boolean and other list based values by displaying
''' a radio button for each item. This acts as an extension of the 
''' standard Windows forms control as it also allows to specify
''' separate labels and values for the options.
''' </summary>
Friend Class ToggleControl
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Fixed pixel height of one radio button row; it sets both the button height and the vertical
  ''' step between buttons.
  ''' </summary>
  Private Const DefaultHeight As Integer = 18

  ''' <summary>
  ''' The selected value.
  ''' </summary>
  Private _Value As String = Nothing

  ''' <summary>
  ''' List of labels to show for the values.
  ''' </summary>
  Private _Labels As String() = New String() {}

  ''' <summary>
  ''' List of defined values.
  ''' </summary>
  Private _Values As String() = New String() {}

  ''' <summary>
  ''' Tooltip string.
  ''' </summary>
  Private _ToolTipText As String = Nothing

  ''' <summary>
  ''' Tooltip control.
  ''' </summary>
  Private _ToolTipCtl As System.Windows.Forms.ToolTip = Nothing

  ''' <summary>
  ''' Event signalling a change in the value.
  ''' </summary>
  Public Event ValueChanged As EventHandler

  ''' <summary>
  ''' Adjusts the number of buttons to the new value
  ''' </summary>
  ''' <param name="newCount">New number of buttons.</param>
  ''' <remarks></remarks>
  Private Sub ConfigureButtons(ByVal newCount As Integer)
    Dim I As Integer
    Dim lCount As Integer

    ' Find number of existing buttons
    For Each ctl As Windows.Forms.Control In Controls
      If TypeOf ctl Is Windows.Forms.RadioButton Then
        lCount += 1
      End If
    Next

    ' Delete buttons from the end until count reached.
    I = (Me.Controls.Count - 1)
    ' Buttons are removed from the highest control index downward, so the first buttons keep
    ' their checked state. Non-radio children are skipped.
    While lCount > newCount AndAlso I >= 0
      Dim btn As Windows.Forms.RadioButton

      btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
      If btn IsNot Nothing Then
        Me.Controls.Remove(btn)
        ' The handler is detached before disposal so the disposed button can never raise
        ' ValueChanged.
        RemoveHandler btn.CheckedChanged, AddressOf Button_CheckedChanged
        btn.Dispose()
        lCount -= 1
      End If
      I -= 1
    End While

    ' add buttons from the end until count reached.
    While lCount < newCount
      Dim btn As Windows.Forms.RadioButton

      btn = New Windows.Forms.RadioButton
      btn.Anchor = Windows.Forms.AnchorStyles.Left Or Windows.Forms.AnchorStyles.Right Or Windows.Forms.AnchorStyles.Top
      btn.AutoEllipsis = True
      ' Buttons are stacked top to bottom: button n (zero-based) sits at y = n * 18, e.g. the
      ' third at y = 36.
      btn.Location = New Point(0, (lCount * ToggleControl.DefaultHeight))
      btn.Name = "opt" & (lCount + 1)
      btn.Size = New Size(Me.ClientSize.Width, ToggleControl.DefaultHeight)
      btn.TabIndex = lCount + 1
      btn.TabStop = True
      btn.UseVisualStyleBackColor = True
      AddHandler btn.CheckedChanged, AddressOf Button_CheckedChanged
      Me.Controls.Add(btn)
      lCount += 1
      ' A tooltip set earlier through SetToolTip is applied to newly created buttons too.
      If _ToolTipCtl IsNot Nothing Then
        _ToolTipCtl.SetToolTip(btn, _ToolTipText)
      End If
    End While

    ' The control keeps room for at least one row: 3 buttons give 54 pixels, while 0 or 1 give
    ' 18.
    If lCount > 1 Then
      Me.Height = (lCount * ToggleControl.DefaultHeight)
    Else
      Me.Height = ToggleControl.DefaultHeight
    End If

    I = 0
    For Each ctl As Windows.Forms.Control In Me.Controls
      If TypeOf ctl Is Windows.Forms.RadioButton Then
        If I < _Values.Length Then
          ' An empty value is replaced by its index in the stored array itself. For example, ""
          ' at index 2 becomes "2", and Values then returns "2".
          If String.IsNullOrEmpty(_Values(I)) = True Then
            _Values(I) = CStr(I)
          End If
          ctl.Tag = _Values(I)
        Else
          ctl.Tag = String.Empty
        End If

        If I < _Labels.Length Then
          ' An empty label falls back to the value at the same index, or to the index when there
          ' is no value.
          If String.IsNullOrEmpty(_Labels(I)) = True Then
            If I < _Values.Length Then
              _Labels(I) = _Values(I)
            Else
              _Labels(I) = CStr(I)
            End If
          End If
          ctl.Text = _Labels(I)
        Else
          ctl.Text = String.Empty
        End If

        I += 1
      End If
    Next
  End Sub

  ''' <summary>
  ''' Handles Button.CheckChanged events.
  ''' </summary>
  ''' <param name="sender">Event source.</param>
  ''' <param name="e">Event arguments.</param>
  ''' <remarks></remarks>
  Private Sub Button_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim btn As Windows.Forms.RadioButton = DirectCast(sender, Windows.Forms.RadioButton)

    ' CheckedChanged fires for the button being unchecked as well. Only the newly checked one
    ' raises ValueChanged, so each selection raises it once.
    If btn.Checked = True Then
      _Value = GetOptionValue()
      RaiseEvent ValueChanged(Me, EventArgs.Empty)
    End If
  End Sub


  ''' <summary>
  ''' Sets the value
  ''' </summary>
  ''' <param name="aValue">Value</param>
  ''' <remarks></remarks>
  Private Sub SetOptionValue(ByVal aValue As String)
    Dim I As Integer
    For I = 0 To Me.Controls.Count - 1
      Dim btn As Windows.Forms.RadioButton

      btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
      If btn IsNot Nothing Then
        ' A value that matches no tag leaves every button unchecked, while the Value property
        ' still keeps it.
        btn.Checked = (aValue = CStr(btn.Tag))
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns the value of the selected option.
  ''' </summary>
  ''' <returns>Value.</returns>
  ''' <remarks></remarks>
  Private Function GetOptionValue() As String
    Dim I As Integer
    For I = 0 To Me.Controls.Count - 1
      Dim btn As Windows.Forms.RadioButton

      btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
      If btn IsNot Nothing AndAlso btn.Checked = True Then
        Return CStr(btn.Tag)
      End If
    Next

    Return String.Empty
  End Function

  Public Sub SetToolTip(ByVal aToolTipCtl As System.Windows.Forms.ToolTip, ByVal aCaption As String)
    If aToolTipCtl Is Nothing Then
      Throw New ArgumentNullException("aToolTipCtl")
    End If

    _ToolTipCtl = aToolTipCtl
    _ToolTipText = aCaption

    For I As Integer = 0 To Me.Controls.Count - 1
      Dim btn As Windows.Forms.RadioButton

      btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
      If btn IsNot Nothing Then
        _ToolTipCtl.SetToolTip(btn, _ToolTipText)
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns the preferred size of the control. This function can
  ''' be overridden in derived classes to provide more accurate
  ''' information.
  ''' </summary>
  ''' <param name="proposedSize">Proposed size.</param>
  ''' <returns>Preferred size.</returns>
  ''' <remarks>
  ''' The base class version simply returns the value returned
  ''' by the standard <see>LayoutEngine.GetPreferredSize</see>
  ''' function.
  ''' </remarks>
  Public Overrides Function GetPreferredSize(ByVal proposedSize As Size) As Size
    Dim size As Size = MyBase.GetPreferredSize(proposedSize)
    Dim lHeight As Integer

    ' Height follows the label count with the same 18-pixel rows, e.g. 4 labels give 72. The
    ' result never shrinks below the base preferred height.
    lHeight = (_Labels.Length * ToggleControl.DefaultHeight)

    If lHeight < ToggleControl.DefaultHeight Then
      lHeight = ToggleControl.DefaultHeight
    End If

    If lHeight > size.Height Then
      size.Height = lHeight
    End If

    Return size
  End Function

  ''' <summary>
  ''' List of label strings to be displayed.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <Category("Appearance")> _
  <Description("Array of strings defining the labels of the radio buttons.")> _
  <DefaultValue(DirectCast(Nothing, System.String()))> _
  Public Property Labels() As String()
    Get
      ' An empty list is reported as Nothing to match DefaultValue, so the designer does not
      ' serialize it.
      If _Labels.Length = 0 Then
        Return Nothing
      End If

      Return _Labels
    End Get
    Set(ByVal value As String())
      Dim lCount As Integer

      If value Is Nothing Then
        value = New String() {}
      End If

      If ParameterControlBase.ArraysDiffer(Of String)(value, _Labels) Then
        lCount = value.Length
        ' The array is cloned so that later changes to the caller's array cannot alter the
        ' buttons.
        _Labels = DirectCast(value.Clone, String())
        ' Values is resized to the label count, so both arrays always have one entry per button.
        ' ReDim to -1 yields an empty array.
        ReDim Preserve _Values(lCount - 1)
        ConfigureButtons(lCount)
        If _Value IsNot Nothing Then
          SetOptionValue(_Value)
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' List of value strings.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Description("Array of strings defining the values of the various selectable options.")> _
  <Category("Appearance")> _
  <Browsable(True)> _
  <DefaultValue(DirectCast(Nothing, System.String()))> _
  Public Property Values() As String()
    Get
      If _Values.Length = 0 Then
        Return Nothing
      Else
        Return _Values
      End If
    End Get
    Set(ByVal value As String())
      Dim lCount As Integer

      If value Is Nothing Then
        value = New String() {}
      End If

      If ParameterControlBase.ArraysDiffer(Of String)(value, _Values) Then
        lCount = value.Length
        _Values = DirectCast(value.Clone, String())
        ReDim Preserve _Labels(lCount - 1)
        ConfigureButtons(lCount)
        If _Value IsNot Nothing Then
          SetOptionValue(_Value)
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' The selected value.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Description("The value of the selected option.")> _
  <Category("Appearance")> _
  <Browsable(True)> _
  <DefaultValue("")> _
  Public Property Value() As String
    Get
      If _Value Is Nothing Then
        Return String.Empty
      End If

      Return _Value
    End Get
    Set(ByVal value As String)
      ' VB string comparison treats Nothing and "" as equal, so setting "" while no value is
      ' stored does nothing. Setting a value that matches a button raises ValueChanged through
      ' Button_CheckedChanged.
      If value <> _Value Then
        _Value = value
        SetOptionValue(value)
      End If
    End Set
  End Property

  ''' <summary>
  ''' Determines whether the control is read-only or changeable by
  ''' the user.
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  <Browsable(True)> _
  <Description("Determines whether the control is read-only or changeable by the user.")> _
  <DefaultValue(False)> _
  <Category("Behavior")> _
  Public Property IsReadonly() As Boolean
    Get
      ' Read-only state lives only in the buttons: the first radio button decides it, and with
      ' no buttons the result is False. Buttons created later start enabled.
      For I As Integer = 0 To Me.Controls.Count - 1
        Dim btn As Windows.Forms.RadioButton

        btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
        If btn IsNot Nothing Then
          Return (btn.Enabled = False)
        End If
      Next

      Return False
    End Get
    Set(ByVal value As Boolean)
      For I As Integer = 0 To Me.Controls.Count - 1
        Dim btn As Windows.Forms.RadioButton

        btn = TryCast(Me.Controls(I), Windows.Forms.RadioButton)
        If btn IsNot Nothing Then
          btn.Enabled = Not (value)
        End If
      Next
    End Set
  End Property

End Class
