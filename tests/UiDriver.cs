// Test helper: drives the modal windows (message boxes, file dialogs, the program's own dialogs)
// that a handler opens, and reaches the private members of the program's forms.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

// Forms are made on the test thread: one test at a time.
[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

public static class UiDriver
{
    private const BindingFlags Any = BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static;

    /// <summary>The texts of the message boxes answered by the last Run.</summary>
    public static readonly List<string> Messages = new List<string>();

    /// <summary>
    /// Runs action; each modal window that opens meanwhile is handed to the next answer in turn.
    /// A message box is recorded in Messages; with no answer left, a window is cancelled.
    /// </summary>
    public static void Run(Action action, params Action<Form>[] answers)
    {
        Queue<Action<Form>> queue = new Queue<Action<Form>>(answers);
        Messages.Clear();
        Form last = null;
        Timer timer = new Timer { Interval = 30 };
        timer.Tick += (s, e) =>
        {
            Form f = Application.OpenForms.Cast<Form>().LastOrDefault(x => x.Modal && x.Visible);
            if (f == null || f == last) return;
            last = f;
            FieldInfo text = f.GetType().GetField("msgbox_text", Any);
            if (text != null) Messages.Add((string)text.GetValue(f));
            if (queue.Count > 0) queue.Dequeue()(f);
            else f.DialogResult = text != null ? DialogResult.OK : DialogResult.Cancel;
        };
        timer.Start();
        try { action(); }
        finally { timer.Stop(); timer.Dispose(); }
    }

    /// <summary>An answer that closes the window with the given result.</summary>
    public static Action<Form> Answer(DialogResult result)
    {
        return f => f.DialogResult = result;
    }

    /// <summary>An answer for a file dialog: names the file and presses its Open/Save button.</summary>
    public static Action<Form> ChooseFile(string path)
    {
        return f =>
        {
            Controls(f).OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.DropDownStyle == ComboBoxStyle.DropDown).Text = path;
            ((Button)f.AcceptButton).PerformClick();
        };
    }

    public static IEnumerable<Control> Controls(Control root)
    {
        foreach (Control c in root.Controls)
        {
            yield return c;
            foreach (Control d in Controls(c)) yield return d;
        }
    }

    public static T Get<T>(object obj, string name)
    {
        Type t = obj as Type ?? obj.GetType();
        FieldInfo f = t.GetField(name, Any);
        if (f != null) return (T)f.GetValue(obj is Type ? null : obj);
        return (T)t.GetProperty(name, Any).GetValue(obj is Type ? null : obj, null);
    }

    public static object Call(object obj, string name, params object[] args)
    {
        Type t = obj as Type ?? obj.GetType();
        MethodInfo m = t.GetMethods(Any).First(x => x.Name == name && x.GetParameters().Length == args.Length);
        try { return m.Invoke(obj is Type ? null : obj, args); }
        catch (TargetInvocationException ex) { throw ex.InnerException; }
    }

    /// <summary>Calls an event handler of a form, as its control would.</summary>
    public static void Click(object form, string handler)
    {
        Call(form, handler, form, EventArgs.Empty);
    }
}
