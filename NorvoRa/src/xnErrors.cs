namespace NorvoRa
{
    using System.Runtime.InteropServices;

    [ComImport, Guid("831D0AE3-A621-4D9E-9E0C-6A988AAC60D3"), CoClass(typeof(xnErrorsClass))]
    public interface xnErrors : _xnErrors, __xnErrors_Event
    {
    }
}
