''' <summary>
''' Values count up from 1 in order, from FusionPol 1 to FusionCommGarantie 19; inserting a member
''' shifts every later value.
''' </summary>
Public Enum CTEnum

    FusionPol = 1          'Ctrl+I
    FusionFC               'Ctrl+C
    FusionVehicule         'Ctrl+V
    FusionEmplacement      'Ctrl+E
    FusionSinistre         'Ctrl+S
    FusionCheque           'Ctrl+H
    FusionVie              'Ctrl+O
    FusionRecu             'Ctrl+U
    FusionSaaq             'Ctrl+A
    FusionEmploye          'Ctrl+Z
    FusionProd             'Ctrl+T
    FusionAutre            'Ctrl+D
    FusionCommercial       'Ctrl+S
    FusionCommRisque       'Ctrl+Q
    FusionCommCouv         'Ctrl+C
    FusionCommCouvRC       'Ctrl+L
    FusionCommCouvUnique   'Ctrl+J
    FusionModuleResponsable 'ctrl+i
    FusionCommGarantie                 'CTRL+D
End Enum
