''' <summary>
''' Holds a single member, fusionCheque, with the explicit value 1.
''' </summary>
Public Enum GLCTEnum
    fusionCheque = 1
End Enum
