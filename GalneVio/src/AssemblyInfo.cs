using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("GalneVio")]
[assembly: AssemblyDescription("GalneVio Component Library for geodatabase network analysis")]
[assembly: AssemblyConfiguration("")]
[assembly: AssemblyProduct("GalneVio")]
[assembly: AssemblyCulture("")]
[assembly: AssemblyVersion("1.0.0.0")]
