''' <summary>
''' Extends the system CheckBox to be able to hide mouse focus border
''' </summary>
Public Class CheckBoxEx
  Inherits CheckBox

  ''' <summary>
  ''' Defaults to True, keeping the focus border until turned off.
  ''' </summary>
  Private mShowMouseFocusBorder As Boolean = True

  ''' <summary>
  ''' Should the checkbox show a border if it has mouse focus
  ''' </summary>
  Public Property ShowMouseFocusBorder() As Boolean
    Get
      Return mShowMouseFocusBorder
    End Get
    Set(ByVal Value As Boolean)
      mShowMouseFocusBorder = Value
    End Set
  End Property

  ''' <summary>
  ''' Override - if Not mShowMouseFocusBorder then always return False
  ''' </summary>
  Protected Overrides ReadOnly Property ShowFocusCues() As Boolean
    Get
      ' The base value is never consulted, so True draws the focus border even after mouse clicks.
      Return mShowMouseFocusBorder
    End Get
  End Property
End Class
