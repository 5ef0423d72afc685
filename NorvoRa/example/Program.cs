using System;
using ComObject;
using NorvoRa;

// On Windows the CLR's COM layer creates the event provider when a handler is added to an
// xnErrors object; here the stand-in COM object does, and raises OnError itself.
class Program
{
    static void Main()
    {
        var source = new ConnectionPointContainer(typeof(__xnErrors));

        var errors = source.Events<__xnErrors_Event>();
        errors.add_OnError((number, description, errSource, helpFile, helpContext, lastDllError) =>
            Console.WriteLine($"OnError {number} '{description}' in {errSource} (help {helpFile}#{helpContext}, last DLL error {lastDllError})"));
        source.Raise(typeof(__xnErrors), 1, 11, "Division by zero", "Module1.Calc", "app.chm", 42, 0);

        ((IDisposable)errors).Dispose();
        Console.WriteLine($"after Dispose: {source.Point(typeof(__xnErrors)).Count} sinks connected");
    }
}
