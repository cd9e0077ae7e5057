''' <summary>
''' Text alignment of a label field (EtiquetteModel.TextAlign): top, middle or bottom, then left,
''' middle/centre or right.
''' </summary>
Public Enum enAlignment
    TL
    TM
    TR
    ML
    MC
    MR
    BL
    BM
    BR
End Enum
