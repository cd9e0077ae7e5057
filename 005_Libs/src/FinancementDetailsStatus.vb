''' <summary>
''' Statuses start at one; Loaded equals NotProcess, so both are 1.
''' </summary>
Public Enum FinancementDetailsStatus
	NotProcess = 1
	Process
	InError
	Loaded = NotProcess
End Enum
