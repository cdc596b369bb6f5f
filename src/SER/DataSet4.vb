Namespace SER
''' <summary>
''' The data set that the form declares as DataSet41; nothing of it is used.
''' </summary>
Public Class DataSet4
    Inherits System.Data.DataSet
End Class
End Namespace
