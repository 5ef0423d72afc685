/*
 * Four members numbered 0 to 3 by declaration order; reordering them changes the values COM
 * callers receive.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("8C898E72-8C76-4BBC-BDA2-2F23202D64EE")]
    public enum eErrorsManager
    {
        iErrAutomatic,
        iErrUser,
        iErrCritical,
        iErrOther
    }
}
