#pragma warning disable 1591

using System;
using System.Reflection;
using System.Security.Permissions;
using System.Runtime.InteropServices;

[assembly: AssemblyDescription("Zenvito Technologies Archiving Storage")]
[assembly: AssemblyCopyright("Copyright © Zenvito Technologies 2003-2014")]
[assembly: AssemblyProduct("Zenvito.Archiving")]

// Setting ComVisible to false makes the types in this assembly not visible 
// to COM components.  If you need to access a type in this assembly from 
// COM, set the ComVisible attribute to true on that type.
[assembly: ComVisible(false)]

// The following GUID is for the ID of the typelib if this project is exposed to COM
[assembly: Guid("CA66C1EA-1ABC-11D7-8EA8-00A0CC33F2D4")]
#pragma warning restore 1591
