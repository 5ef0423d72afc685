// Stand-in for the VB6 runtime's type library (VBRUN), which is not to be had here.
// WelraVan only names its namespace (EncDecFormat.cs) and uses none of its types.
namespace VBRUN
{
}
