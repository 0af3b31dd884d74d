''' <summary>
''' Defines an empty public class whose instances hold no state and expose only inherited Object
''' members.
''' </summary>
Public Class Block

End Class
