using System;
using System.Collections.Generic;
using ComObject;
using NorvoRa;
using Xunit;

public class EventProviderTests
{
    readonly ConnectionPointContainer _source = new ConnectionPointContainer(typeof(__xnErrors));

    [Fact]
    public void OnErrorReachesTheHandlerWithItsSixArguments()
    {
        object[] received = null;
        _source.Events<__xnErrors_Event>().add_OnError((number, description, source, helpFile, helpContext, lastDllError) =>
            received = new object[] { number, description, source, helpFile, helpContext, lastDllError });

        _source.Raise(typeof(__xnErrors), 1, 5, "Invalid procedure call", "Main.Load", "help.chm", 12, 87);

        Assert.Equal(new object[] { 5, "Invalid procedure call", "Main.Load", "help.chm", 12, 87 }, received);
    }

    [Fact]
    public void RemovingOneOfTwoHandlersUnadvisesOnlyItsSink()
    {
        var raised = new List<string>();
        __xnErrors_OnErrorEventHandler first = (n, d, s, f, c, l) => raised.Add("first");
        __xnErrors_OnErrorEventHandler second = (n, d, s, f, c, l) => raised.Add("second");
        var errors = _source.Events<__xnErrors_Event>();
        errors.add_OnError(first);
        errors.add_OnError(second);

        errors.remove_OnError(first);
        _source.Raise(typeof(__xnErrors), 1, 5, "", "", "", 0, 0);

        Assert.Equal(new[] { "second" }, raised);
        Assert.Equal(1, _source.Point(typeof(__xnErrors)).Count);
    }

    [Fact]
    public void DisposeDisconnectsEverySink()
    {
        int raised = 0;
        var errors = _source.Events<__xnErrors_Event>();
        errors.add_OnError((n, d, s, f, c, l) => raised++);
        errors.add_OnError((n, d, s, f, c, l) => raised++);

        ((IDisposable)errors).Dispose();
        _source.Raise(typeof(__xnErrors), 1, 5, "", "", "", 0, 0);

        Assert.Equal(0, raised);
        Assert.Equal(0, _source.Point(typeof(__xnErrors)).Count);
    }
}
