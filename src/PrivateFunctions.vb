Namespace Global.MIDETRA.DTM.PrivateFunctions.ParameterControl

  ''' <summary>
  ''' Edit state that a value control host is set to by SetLocked.
  ''' </summary>
  Friend Enum PreEditState
    peEditable
    peLocked
  End Enum

  ''' <summary>
  ''' Arguments of the EndEdit event; Cancel is True when the edit was cancelled.
  ''' </summary>
  Friend Class CancelEventArgs
    Inherits System.ComponentModel.CancelEventArgs
  End Class

  ''' <summary>
  ''' Handler of the EndEdit event.
  ''' </summary>
  Friend Delegate Sub CancelEventHandler(ByVal sender As Object, ByVal e As CancelEventArgs)

End Namespace
