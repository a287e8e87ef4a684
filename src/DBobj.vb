''' <summary>
''' Database object that PublicFunction.getUserSlot creates; it holds nothing of its own.
''' </summary>
Public Class DBobj
End Class
