using Microsoft.Win32;
using System.Security.Permissions;
using System.Runtime.InteropServices;


namespace WelraVan
{
	[GuidAttribute("3AACCBFC-108A-46D6-83C6-9A09911B5449")]
	public enum EShowHelpCommands
	{
		HELP_FINDER     = 0xb,
		HELP_COMMAND    = 0x102,
		HELP_CONTENTS   = 0x3,
		HELP_CONTEXT    = 0x1,
		HELP_CONTEXTPOPUP   = 0x8,
		HELP_FORCEFILE   = 0x9,
		HELP_HELPONHELP   = 0x4,
		HELP_INDEX   = 0x3,
		HELP_KEY    = 0x101,
		HELP_MULTIKEY   = 0x201,
		HELP_PARTIALKEY   = 0x105,
		HELP_QUIT   = 0x2,
		HELP_SETCONTENTS   = 0x5,
		HELP_SETINDEX   = 0x5,
		HELP_SETWINPOS   = 0x203,
	}
	
	[GuidAttribute("43FE8193-5C6E-4C13-B838-85C33681455D")]
	public enum EShowHelpWindowPos
	{
    	SW_HIDE             = 0x00,
        SW_MAXIMIZE         = 0x03,
        SW_MINIMIZE         = 0x06,
        SW_SHOW             = 0x05,
        SW_SHOWMAXIMIZED    = 0x03,
        SW_SHOWMINIMIZED    = 0x02,
        SW_SHOWMINNOACTIVE  = 0x07,
        SW_SHOWNA           = 0x08,
        SW_SHOWNOACTIVATE   = 0x04,
        SW_SHOWNORMAL       = 0x01

	}
}
