Imports System.ServiceModel.Description
Imports Xunit

Public Class ContractTests
    <Fact>
    Public Sub ContractHoldsTheOperations()
        Dim cd = ContractDescription.GetContract(GetType(WcfSolroLia.ILTPDF))
        Assert.Contains(cd.Operations, Function(o) o.Name = "ShowSOLROLIAWithId")
    End Sub
End Class
