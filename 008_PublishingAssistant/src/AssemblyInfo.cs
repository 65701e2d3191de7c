using System.Reflection;
using System.Runtime.CompilerServices;

[assembly: AssemblyTitle("HelperClasses")]
[assembly: AssemblyProduct("HelperClasses")]
[assembly: AssemblyCompany("Ixrevan House Foundation")]
[assembly: InternalsVisibleTo("ResourcesTest")]
