using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Xunit;

/// <summary>
/// Drives a shown form as a user would: clicks its buttons and closes the message boxes they open.
/// </summary>
public static class Ui
{
    /// <summary>
    /// Clicks the form's button and returns the titles of the message boxes that the click opened.
    /// </summary>
    public static List<string> Click(Form form, string button)
    {
        return Answer(form, ((Button)form.Controls[button]).PerformClick);
    }

    /// <summary>
    /// Does the action and returns the titles of the message boxes that it opened, closing each.
    /// </summary>
    public static List<string> Answer(Form form, Action action)
    {
        List<string> titles = new List<string>();
        System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer { Interval = 100 };
        closer.Tick += (sender, e) =>
        {
            foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f != form).ToList())
            {
                titles.Add(box.Text);
                box.Close();
            }
        };
        closer.Start();
        try
        {
            action();
        }
        finally
        {
            closer.Dispose();
        }
        return titles;
    }

    /// <summary>
    /// Lets the form handle its messages until the condition holds, for ten seconds at most by default.
    /// </summary>
    public static void WaitFor(Func<bool> condition, int seconds = 10)
    {
        Stopwatch watch = Stopwatch.StartNew();
        while (!condition())
        {
            Assert.True(watch.ElapsedMilliseconds < seconds * 1000, "timed out");
            Application.DoEvents();
            Thread.Sleep(20);
        }
    }
}
