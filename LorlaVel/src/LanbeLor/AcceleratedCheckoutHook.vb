Imports EVT.RetailFramework
Imports EVT.RetailFramework.Attributes
Imports EVT.RetailFramework.BusinessTypes
Imports EVT.RetailFramework.DB
Imports EVT.RetailFramework.Entities
Imports EVT.RetailFramework.Interfaces
Imports EVT.RetailFramework.ServerServices
Imports EVT.RetailFramework.Validation

Imports EVT.RetailFramework.Logging


Namespace LanbeLor
End Namespace
