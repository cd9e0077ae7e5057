''' <summary>
''' Five payment methods numbered explicitly from one, Check through Later.
''' </summary>
Public Enum PaiementMethodType
       Check = 1
       CreditCard = 2
       BankTransfert = 3
       Cash = 4
       Later = 5
   End Enum
