using System;
using ComObject;
using WelraVan;

// On Windows the CLR's COM layer creates the event provider when a handler is added to a
// WelraVan object; here the stand-in COM object does, and raises the events itself.
class Program
{
    static void Main()
    {
        var source = new ConnectionPointContainer(typeof(__xnTimer), typeof(__xnDialogs));

        var timer = source.Events<__xnTimer_Event>();
        timer.add_OnTimer(() => Console.WriteLine("OnTimer"));
        source.Raise(typeof(__xnTimer), 1);

        var dialogs = source.Events<__xnDialogs_Event>();
        dialogs.add_WMCommand((int hDlg, ref int wParam, ref int lParam) => { Console.WriteLine($"WMCommand {hDlg} {wParam} {lParam}"); wParam = 0; });
        dialogs.add_DialogOK((ref bool bCancel) => { Console.WriteLine("DialogOK: cancelled"); bCancel = true; });
        var wmCommand = new object[] { 7, 273, 0 };
        source.Raise(typeof(__xnDialogs), 1, wmCommand);
        var dialogOk = new object[] { false };
        source.Raise(typeof(__xnDialogs), 5, dialogOk);
        Console.WriteLine($"back at the source: wParam {wmCommand[1]}, bCancel {dialogOk[0]}");

        ((IDisposable)dialogs).Dispose();
        Console.WriteLine($"after Dispose: {source.Point(typeof(__xnDialogs)).Count} dialog sinks connected");
    }
}
