// Stand-in for the NetCOBOL runtime, which can't be had here: Module.cs imports its namespace
// and calls nothing in it, so this file only declares the namespace.
namespace Fujitsu.COBOL
{
}
