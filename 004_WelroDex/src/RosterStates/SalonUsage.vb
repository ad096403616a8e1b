' Answers whether the simple salon is in use: IsSalonInUse passes the result of
' modSimpleSalon.UsingsimpleSalon through QuerySimpleSalonInUse unchanged.
Namespace RosterStates
Friend Module SalonUsage
 Public Function IsSalonInUse() As Boolean
  Return QuerySimpleSalonInUse()
 End Function
 Friend Function QuerySimpleSalonInUse() As Boolean
  Return WelroDex.LorvoNo.modSimpleSalon.UsingsimpleSalon()
 End Function
End Module
End Namespace
