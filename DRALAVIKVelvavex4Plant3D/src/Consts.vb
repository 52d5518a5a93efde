Module Consts
  ' This name is used if a name for a listbox is needed
  ' to make settings with different registered developer symbols distinguishable
  Public Const REGISTERED_DEVELOPER_SYMBOL As String = "L4P_"
  ''' <summary>
  ''' For example, 90 * Piover180 = 1.5708 rad.
  ''' </summary>
  Public Const Piover180 As Double = Math.PI / 180 ' for converting from degrees into radians
  ''' <summary>
  ''' For example, 1.5708 * _180overPi = 90 degrees.
  ''' </summary>
  Public Const _180overPi As Double = 180 / Math.PI ' for converting from radians into degrees

End Module
