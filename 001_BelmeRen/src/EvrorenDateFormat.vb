''' <summary>
''' Date layouts numbered 0 to 3; dmy shares the value 1 with JJ_mm_AAAA.
''' </summary>
Public Enum EvrorenDateFormat
    JJ_MMM_AAAA = 0    '28 avr 2007
    JJ_mm_AAAA = 1     '28/04/2007
    mm_JJ_AAAA = 2     '04/28/2007
    AAAA_mm_JJ = 3    '2007-04-28
    dmy = 1
End Enum
