using System.Runtime.InteropServices;
using System.Security.Permissions;
using Microsoft.Win32;
using VBRUN;

namespace WelraVan
{
	[GuidAttribute("E250E9B6-8A12-472A-861F-15636AF53D9B")]
	public enum EncDecFormat
	{
		edfBase64 = 0,
		edfHex = 1,
		edfHexAscii = 2,
		edfHexAddr = 3,
		edfHexAsciiAddr = 4,
		edfHexRaw = 5,
	}
}
