using System.Runtime.InteropServices;

namespace WelraVan
{
	[GuidAttribute("6DED60E4-A666-49D9-B2AA-39D5A75D4464")]
	public enum EncodeFolding
	{
		efCrLf = 0,
		efLf = 1,
		efNoFolding = 2,
	}
}
