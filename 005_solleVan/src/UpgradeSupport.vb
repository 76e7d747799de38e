' Exposes one module-level zcAsiSharedBase instance, created with New.
Option Strict Off
Option Explicit On

Friend Module UpgradeSupport
	Friend zcAsiSharedBase_definst As New zcAsiSharedBase
End Module
