' EA.Net: genetic-algorithm optimiser. The allocation engine only creates it and calls nothing
' on it, so it has no members.
Public Class GA
End Class
