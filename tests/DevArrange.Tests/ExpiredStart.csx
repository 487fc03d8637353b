// DevArrangeTests.ExpiredTrial: starts the program (MainProc.Main) on the database DEVARRANGE_DB, presses the
// menu's 端末配置 and answers each message box with OK, printing its text; prints OPENED if the screen opened.
// Run with the Mono C# shell copied beside DevArrangeExec.exe, so that the program finds its Data folder.
LoadAssembly("System.Windows.Forms");
LoadAssembly("DevArrangeExec.exe");
LoadAssembly("DevClassLib.dll");
using System.Windows.Forms; using System.Reflection;
DevClassLib.ClassDB.DBFile = Environment.GetEnvironmentVariable("DEVARRANGE_DB");
var main = Type.GetType("DevArrangeExec.MainProc, DevArrangeExec");
var closer = new Timer { Interval = 200 };
closer.Tick += (s, e) => {
    foreach (Form f in Application.OpenForms) if (f.Modal) {
        Console.WriteLine(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(f));
        f.DialogResult = DialogResult.OK; return; } };
var start = new Timer { Interval = 500 };
start.Tick += (s, e) => { start.Stop(); closer.Start();
    var menu = (Form)main.GetField("cMenu").GetValue(null);
    ((Button)menu.GetType().GetProperty("Pf_DevArrange", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(menu)).PerformClick();
    Console.WriteLine("OPENED"); Application.Exit(); };
start.Start();
main.GetMethod("Main").Invoke(null, null);
