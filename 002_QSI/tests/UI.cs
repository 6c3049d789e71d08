using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;

/// <summary>
/// Reaches what a form keeps private, and answers the modal windows it opens.
/// </summary>
public static class UI
{
    private const BindingFlags Flags = BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.Instance;

    public static T Get<T>(object o, string field)
    {
        return (T)o.GetType().GetField(field, Flags).GetValue(o);
    }

    /// <summary>Calls a protected On... method of a control, as the window system does for a user.</summary>
    public static void Raise(object c, string method, EventArgs e)
    {
        c.GetType().GetMethod(method, Flags).Invoke(c, new object[] { e });
    }

    /// <summary>Types the file name into a file dialog and presses its Save or Open button.</summary>
    public static void Answer(FileDialog dialog, string path)
    {
        ((ComboBox)typeof(FileDialog).GetField("fileNameComboBox", Flags).GetValue(dialog)).Text = path;
        ((Button)typeof(FileDialog).GetField("openSaveButton", Flags).GetValue(dialog)).PerformClick();
    }

    /// <summary>
    /// Runs act; each modal window opened meanwhile is listed as "caption: message" and handed to
    /// answer, or closed when there is none.
    /// </summary>
    public static List<string> Dialogs(Action act, Action<Form> answer = null)
    {
        List<string> seen = new List<string>();
        using (System.Windows.Forms.Timer t = new System.Windows.Forms.Timer { Interval = 100 })
        {
            t.Tick += delegate
            {
                foreach (Form d in Application.OpenForms.Cast<Form>().Where(d => d.Modal && !d.IsDisposed).ToList())
                {
                    FieldInfo text = d.GetType().GetField("msgbox_text", Flags);
                    seen.Add(d.Text + ": " + (text == null ? "" : (string)text.GetValue(d)));
                    if (answer == null) d.Close(); else answer(d);
                }
            };
            t.Start();
            act();
        }
        return seen;
    }

    /// <summary>Handles window messages until done holds; fails after a minute.</summary>
    public static void PumpUntil(Func<bool> done)
    {
        DateTime end = DateTime.Now.AddMinutes(1);
        while (!done())
        {
            if (DateTime.Now > end) throw new TimeoutException();
            Application.DoEvents();
            Thread.Sleep(10);
        }
    }
}
