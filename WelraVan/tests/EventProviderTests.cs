using System;
using System.Collections.Generic;
using ComObject;
using WelraVan;
using Xunit;

public class EventProviderTests
{
    readonly ConnectionPointContainer _source = new ConnectionPointContainer(typeof(__xnTimer), typeof(__xnDialogs));

    [Fact]
    public void OnTimerReachesTheHandler()
    {
        int ticks = 0;
        _source.Events<__xnTimer_Event>().add_OnTimer(() => ticks++);

        _source.Raise(typeof(__xnTimer), 1);

        Assert.Equal(1, ticks);
    }

    [Fact]
    public void EveryDialogEventReachesItsHandlerAndRefArgumentsComeBack()
    {
        var raised = new List<string>();
        var dialogs = _source.Events<__xnDialogs_Event>();
        dialogs.add_WMCommand((int hDlg, ref int wParam, ref int lParam) => { raised.Add("WMCommand " + hDlg); wParam = 1; lParam = 2; });
        dialogs.add_InitDialog(hDlg => raised.Add("InitDialog " + hDlg));
        dialogs.add_FileChange(hDlg => raised.Add("FileChange " + hDlg));
        dialogs.add_FolderChange(hDlg => raised.Add("FolderChange " + hDlg));
        dialogs.add_DialogOK((ref bool bCancel) => { raised.Add("DialogOK"); bCancel = true; });
        dialogs.add_TypeChange(hDlg => raised.Add("TypeChange " + hDlg));
        dialogs.add_DialogClose(() => raised.Add("DialogClose"));

        var wmCommand = new object[] { 9, 0, 0 };
        _source.Raise(typeof(__xnDialogs), 1, wmCommand);
        for (int dispId = 2; dispId <= 4; dispId++)
            _source.Raise(typeof(__xnDialogs), dispId, 9);
        var dialogOk = new object[] { false };
        _source.Raise(typeof(__xnDialogs), 5, dialogOk);
        _source.Raise(typeof(__xnDialogs), 6, 9);
        _source.Raise(typeof(__xnDialogs), 7);

        Assert.Equal(new[] { "WMCommand 9", "InitDialog 9", "FileChange 9", "FolderChange 9", "DialogOK", "TypeChange 9", "DialogClose" }, raised);
        Assert.Equal(new object[] { 9, 1, 2 }, wmCommand);
        Assert.True((bool)dialogOk[0]);
    }

    [Fact]
    public void RemovingOneOfTwoHandlersUnadvisesOnlyItsSink()
    {
        var raised = new List<string>();
        __xnDialogs_DialogCloseEventHandler first = () => raised.Add("first");
        __xnDialogs_DialogCloseEventHandler second = () => raised.Add("second");
        var dialogs = _source.Events<__xnDialogs_Event>();
        dialogs.add_DialogClose(first);
        dialogs.add_DialogClose(second);

        dialogs.remove_DialogClose(first);
        _source.Raise(typeof(__xnDialogs), 7);

        Assert.Equal(new[] { "second" }, raised);
        Assert.Equal(1, _source.Point(typeof(__xnDialogs)).Count);
    }

    [Fact]
    public void DisposeDisconnectsEverySink()
    {
        int ticks = 0;
        var timer = _source.Events<__xnTimer_Event>();
        timer.add_OnTimer(() => ticks++);
        timer.add_OnTimer(() => ticks++);
        var dialogs = _source.Events<__xnDialogs_Event>();
        dialogs.add_InitDialog(hDlg => ticks++);
        dialogs.add_DialogClose(() => ticks++);

        ((IDisposable)timer).Dispose();
        ((IDisposable)dialogs).Dispose();
        _source.Raise(typeof(__xnTimer), 1);
        _source.Raise(typeof(__xnDialogs), 7);

        Assert.Equal(0, ticks);
        Assert.Equal(0, _source.Point(typeof(__xnTimer)).Count);
        Assert.Equal(0, _source.Point(typeof(__xnDialogs)).Count);
    }
}
