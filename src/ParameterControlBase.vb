''' <summary>
''' Base of the parameter controls; holds the helpers that the value controls share.
''' </summary>
Friend Class ParameterControlBase

  ''' <summary>
  ''' Returns True when the two arrays differ in length or in any element.
  ''' </summary>
  ''' <param name="aArray1">First array.</param>
  ''' <param name="aArray2">Second array.</param>
  ''' <returns>True if the arrays differ.</returns>
  Public Shared Function ArraysDiffer(Of T)(ByVal aArray1 As T(), ByVal aArray2 As T()) As Boolean
    If aArray1.Length <> aArray2.Length Then
      Return True
    End If

    For I As Integer = 0 To aArray1.Length - 1
      If Not Object.Equals(aArray1(I), aArray2(I)) Then
        Return True
      End If
    Next

    Return False
  End Function

End Class
