' Pairs a commission kind, e_TypeCommission imported from cCommission, with a Double amount.
Imports BelmeRen.cCommission

Friend Structure Commission
    Public Type As e_TypeCommission

    Public Montant As Double
End Structure
