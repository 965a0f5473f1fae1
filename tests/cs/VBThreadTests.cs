/*
 * Drives VBThread.Form1 through the Ui helpers: Button1 starts a worker thread whose count shows
 * in Label1, and the form keeps that thread in its private field t, read and set here by
 * reflection. Each test starts a worker, clicks the other buttons and checks Label1, Label2,
 * Button1's enabled state, the message-box titles and the worker's ThreadState. Tests that leave a
 * worker running click Button5 before the form is disposed.
 */
using System;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Xunit;

public class VBThreadTests
{
    /// <summary>
    /// xUnit builds a new instance for each test, so the flag is set before every test.
    /// </summary>
    public VBThreadTests()
    {
        // Controls may then be touched only from the thread that made them, as under a debugger.
        Control.CheckForIllegalCrossThreadCalls = true;
    }

    private static int Count(Form form)
    {
        string text = form.Controls["Label1"].Text;
        // The prefix is 17 characters, so "Thread itération 12" gives 12; any other text, such as
        // the initial label or "Exiting Thread", gives -1, which no wait for a count above 0
        // accepts.
        return text.StartsWith("Thread itération ") ? int.Parse(text.Substring(17)) : -1;
    }

    /// <summary>
    /// The form sets this field to null once it forgets its worker, which AssertEndsTheWorker
    /// checks.
    /// </summary>
    private static readonly FieldInfo WorkerField = typeof(VBThread.Form1).GetField("t", BindingFlags.NonPublic | BindingFlags.Instance);

    private static Thread Worker(Form form)
    {
        return (Thread)WorkerField.GetValue(form);
    }

    private static Form Started()
    {
        Form form = new VBThread.Form1();
        form.Show();
        Ui.Click(form, "Button1");
        // Waiting for the first count makes sure the worker is running before the test clicks
        // anything else.
        Ui.WaitFor(() => Count(form) > 0);
        return form;
    }

    private static void WaitForSuspended(Thread worker)
    {
        // ThreadState is a set of flags, and the Suspended bit appears only once the thread has
        // actually stopped, which can come after the click that asked for it.
        Ui.WaitFor(() => (worker.ThreadState & ThreadState.Suspended) != 0);
    }

    [Fact]
    public void StartCountsOnAWorkerAndDisablesStart()
    {
        using (Form form = Started())
        {
            Assert.False(form.Controls["Button1"].Enabled);
            int count = Count(form);
            // A rise of more than two proves the worker keeps counting rather than having written
            // one value.
            Ui.WaitFor(() => Count(form) > count + 2);
            Ui.Click(form, "Button5");
        }
    }

    [Fact]
    public void ThreadStateTellsWhetherThereIsAWorker()
    {
        using (Form form = new VBThread.Form1())
        {
            form.Show();
            // With no worker, Button2 opens a box titled "VBThread" and leaves Label2 unchanged;
            // once a worker exists the box is titled "Info" and Label2 shows the state.
            Assert.Equal(new[] { "VBThread" }, Ui.Click(form, "Button2"));
            Assert.Equal("Label2", form.Controls["Label2"].Text);
            Ui.Click(form, "Button1");
            Assert.Equal(new[] { "Info" }, Ui.Click(form, "Button2"));
            Assert.StartsWith("ThreadState : ", form.Controls["Label2"].Text);
            Ui.Click(form, "Button5");
        }
    }

    /// <summary>
    /// Clicks the button on a started worker: it ends, Start is enabled and the form forgets it.
    /// </summary>
    private static void AssertEndsTheWorker(string button)
    {
        using (Form form = Started())
        {
            Thread worker = Worker(form);
            Assert.Empty(Ui.Click(form, button));
            Assert.StartsWith("ThreadState : ", form.Controls["Label2"].Text);
            Assert.True(form.Controls["Button1"].Enabled);
            // Join returns false if the thread is still alive after five seconds, failing the
            // test.
            Assert.True(worker.Join(5000));
            Assert.Null(Worker(form));
        }
    }

    [Fact]
    public void InterruptEndsTheWorkerAtItsNextSleep()
    {
        AssertEndsTheWorker("Button3");
        // The worker's method ends without an error, which would otherwise end the program.
        using (Form form = new VBThread.Form1())
        {
            form.Show();
            Exception error = null;
            Thread worker = new Thread(() =>
            {
                try
                {
                    // Running ThreadMethod inside this lambda lets an exception it throws be
                    // caught as the inner exception of TargetInvocationException instead of
                    // escaping the thread.
                    typeof(VBThread.Form1).GetMethod("ThreadMethod", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);
                }
                catch (TargetInvocationException e)
                {
                    error = e.InnerException;
                }
            });
            // Storing the thread in the form's field makes Button3 act on this worker.
            WorkerField.SetValue(form, worker);
            worker.Start();
            Ui.WaitFor(() => Count(form) > 0);
            Ui.Click(form, "Button3");
            Ui.WaitFor(() => !worker.IsAlive);
            Assert.Null(error);
        }
    }

    [Fact]
    public void SuspendFreezesTheCount()
    {
        using (Form form = Started())
        {
            Thread worker = Worker(form);
            Ui.Click(form, "Button4");
            Assert.Contains("Suspend", form.Controls["Label2"].Text);
            WaitForSuspended(worker);
            int count = Count(form);
            // While suspended, the count must stay the same over 300 ms.
            Thread.Sleep(300);
            Assert.Equal(count, Count(form));
            Ui.Click(form, "Button6");
            Ui.Click(form, "Button5");
        }
    }

    [Fact]
    public void AFullRunEndsAndSuspendThenDoesNothing()
    {
        using (Form form = Started())
        {
            // A full run takes a while, so this waits up to 60 seconds for Button1 to be enabled
            // again.
            Ui.WaitFor(() => form.Controls["Button1"].Enabled, 60);
            Assert.Equal("Exiting Thread", form.Controls["Label1"].Text);
            Assert.True(Worker(form).Join(5000));
            // Once the worker has ended, Button4 opens no box and Label2 keeps its initial text.
            Assert.Empty(Ui.Click(form, "Button4"));
            Assert.Equal("Label2", form.Controls["Label2"].Text);
        }
    }

    [Fact]
    public void StopAbortsTheWorker()
    {
        AssertEndsTheWorker("Button5");
    }

    [Fact]
    public void ResumeGoesOnAndSwallowsTheErrorOfARunningWorker()
    {
        using (Form form = Started())
        {
            Ui.Click(form, "Button4");
            WaitForSuspended(Worker(form));
            int count = Count(form);
            Assert.Empty(Ui.Click(form, "Button6"));
            Ui.WaitFor(() => Count(form) > count);
            string state = form.Controls["Label2"].Text;
            // Clicking Button6 again while the worker runs opens no box and leaves Label2 as it
            // was.
            Assert.Empty(Ui.Click(form, "Button6"));
            Assert.Equal(state, form.Controls["Label2"].Text);
            Ui.Click(form, "Button5");
        }
    }

    [Fact]
    public void ClosingSaysSoAndAbortsTheWorker()
    {
        Form form = Started();
        Thread worker = Worker(form);
        // Closing the form opens exactly one box, titled "Info", and the worker must then end
        // within five seconds.
        Assert.Equal(new[] { "Info" }, Ui.Answer(form, form.Close));
        Assert.True(worker.Join(5000));
    }
}
