' Declares a WCF service contract with one operation that takes authentication details and a date
' range and returns a list of Transaction records. The attributes tie the contract to its
' configuration name and the operation to its request and reply action names.
Imports System.CodeDom.Compiler
Imports System.ServiceModel

Namespace ServiceFinancierVellatix
	<ServiceContract(ConfigurationName:="ServiceFinancierVellatix.IFinancement")>
	<GeneratedCode("System.ServiceModel", "4.0.0.0")>
	Public Interface IFinancement

		<OperationContract(Action:="http://tempuri.org/IFinancement/GetEncaissements", ReplyAction:="http://tempuri.org/IFinancement/GetEncaissementsResponse")>
		Function GetEncaissements(authentificationInformation As AuthentificationInformation, from As Date, [to] As Date) As List(Of Transaction)
	End Interface
End Namespace
