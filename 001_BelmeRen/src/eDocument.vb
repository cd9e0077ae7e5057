''' <summary>
''' Declares three enumerations; e_eDocs takes implicit values from 0 (GRPC = 0 through PROMUT =
''' 10), so inserting a member there shifts all later values.
''' </summary>
Public Enum e_eDocs
    GRPC
    ECMU
    UCCA
    UNIQ
    SOCNAT
    TRG
    ECHE
    PAFCO
    NorthBridge
    CSIOeDelivery
    PROMUT
End Enum
Public Enum eDocType
    CarteRose = 1
    PDF = 2
End Enum
Public Enum e_eDocsName
    Pol_Doc_Date = 1
    Pol_Date_Doc = 2
    Doc_Pol_date = 3
    Doc_Date_Pol = 4
    Date_Pol_Doc = 5
    Date_Doc_Pol = 6
    Pol_Date = 7
    Pol_doc = 8
    Doc_Pol = 9
    Doc_Date = 10
    Date_Doc = 11
    Date_Pol = 12
    Doc = 13
    Dte = 14
    Pol = 15
End Enum
