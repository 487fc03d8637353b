// DevArrangeTests.ExpiredTrial, TrialDataTests: starts the program (MainProc.Main) on the database DEVARRANGE_DB,
// answers each message box with OK, printing its text, and once the menu shows presses its button DEVARRANGE_BUTTON
// (default Pf_DevArrange); prints OPENED if it got that far.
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
var button = Environment.GetEnvironmentVariable("DEVARRANGE_BUTTON") ?? "Pf_DevArrange";
var start = new Timer { Interval = 500 };
start.Tick += (s, e) => {
    var menu = (Form)main.GetField("cMenu").GetValue(null);
    if (menu == null || !menu.Visible) return;
    start.Stop();
    ((Button)menu.GetType().GetProperty(button, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(menu)).PerformClick();
    Console.WriteLine("OPENED"); Application.Exit(); };
start.Start(); closer.Start();
main.GetMethod("Main").Invoke(null, null);
