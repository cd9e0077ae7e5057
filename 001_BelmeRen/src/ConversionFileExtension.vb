''' <summary>
''' File formats numbered 0 to 4: FODT, RTF, PDF, ODT, FODS.
''' </summary>
Public Enum ConversionFileExtension
    FODT = 0
    RTF = 1
    PDF
    ODT
    FODS
End Enum
