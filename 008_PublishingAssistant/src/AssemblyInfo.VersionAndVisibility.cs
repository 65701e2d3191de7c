using System;
using System.Reflection;
using System.Resources;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

// General Information about an assembly is controlled through the following
// set of attributes. Change these attribute values to modify the information
// associated with an assembly.

// Review the values of the assembly attributes

[assembly: AssemblyTitle("HelperClasses")]
[assembly: AssemblyProduct("HelperClasses")]

// Setting ComVisible to false makes the types in this assembly not visible
// to COM components. If you need to access a type in this assembly from
// COM, set the ComVisible attribute to true on that type.
[assembly: ComVisible(false)]

// Version format is intended to conform to Semantic Versioning 2.0.0 (http://semver.org/),
// but with an extra (patch) number: <major>.<minor>.<patch>.<build>[-<phase>.<revision available for phase>]
// Use only valid AssemblyVersion-compliant version syntax, so the last number is build number.
// To prevent conflicting build numbers on the same <major>.<minor>.<patch>, avoid putting the
// build agent in the major, minor or patch positions - but that is standard reserved for
// incompatible|breaking changes, new features without breaking or bug fixes only changes.
[assembly: AssemblyVersion("6.1.105.68")]
#if CleanEnvBuildServer
[assembly: AssemblyFileVersion("6.1.105.68+Fd21194b2526d1278eaf50713c620c37f4b0ab533")]
#else
[assembly: AssemblyFileVersion("6.1.105.68+Db13d")]
#endif

// The VB program (assembly App) subclasses PAForms.Controls.CategoryControl and reaches its internal controls.
[assembly: InternalsVisibleTo("App")]
