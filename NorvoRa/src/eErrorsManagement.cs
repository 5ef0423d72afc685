/*
 * Type returned by Monitoring and held by the Action property. Its members take the values 0 to 3
 * in declaration order.
 */
namespace NorvoRa
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [Guid("3F69C9C8-E579-4EFB-849F-AD9AAFD273CB")]
    public enum eErrorsManagement
    {
        iErrResume,
        iErrResumeNext,
        iErrAbort,
        iErrAsk
    }
}
