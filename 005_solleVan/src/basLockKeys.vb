' Holds a single shared flag, gWaitForRestart, with no logic of its own.
Option Strict Off
Option Explicit On

Imports solleVan.modGlobals
Module basLockKeys
	
	Public gWaitForRestart As Boolean
End Module
