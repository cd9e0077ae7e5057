''' <summary>
''' A status strip that adds nothing to its base class.
''' </summary>
Public Class EvrorenStatusStrip
    Inherits StatusStrip

End Class
