/*
 * Tests for starting PayMaster and for its main window, with the program's settings and test rows
 * loaded through FormTestSupport. The start test cannot call Program.Main inside the test process,
 * so it writes a small exe into the test output folder once, runs it with mono as a child process,
 * and compares what that child prints. In the child, PayMasterStart.Main invokes Program.Main
 * under FormTestSupport.Run, records every window and message box it meets, closes them so Main
 * returns, and prints the resulting StaffData. The main window test clicks the two buttons in
 * process and checks which forms open, who owns them, and the colours chosen by the app mode.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Reflection.Emit;
using System.Text;
using System.Windows.Forms;
using CommonProcessLib;
using CommonProcessLib.Types;
using Xunit;
using static SalesInput.Tests.FormTestSupport;

namespace SalesInput.Tests
{
    /// <summary>
    /// PayMaster の起動とメイン画面のテスト。表示が必要です(xvfb-run -a)。
    /// </summary>
    [Collection(FormTestSupport.Globals)]
    public class PayMasterTests
    {
        /// <summary>
        /// Employee id reserved for these tests; the start test also uses 社員No + 1 as an id it
        /// makes sure does not exist.
        /// </summary>
        private const int 社員No = 990101;

        /// <summary>
        /// 起動exe(PayMasterStart.Main を呼ぶだけの exe)。起動引数(Environment.GetCommandLineArgs)と
        /// exe のフォルダ(Assembly.GetEntryAssembly)を PayMaster.exe と同じにするため、exe のフォルダに作ります。
        /// </summary>
        private static readonly Lazy<string> StartExe = new Lazy<string>(() =>
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            const string exe = "PayMasterStart.exe";
            AssemblyBuilder assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(new AssemblyName("PayMasterStart"), AssemblyBuilderAccess.Save, dir);
            // Abstract plus Sealed makes Start a static class, which is how C# static classes
            // appear in metadata.
            TypeBuilder type = assembly.DefineDynamicModule("PayMasterStart", exe).DefineType("Start", TypeAttributes.Public | TypeAttributes.Abstract | TypeAttributes.Sealed);
            MethodBuilder main = type.DefineMethod("Main", MethodAttributes.Public | MethodAttributes.Static, typeof(void), Type.EmptyTypes);
            ILGenerator il = main.GetILGenerator();
            // Main has no arguments of its own; the child still sees the command line through
            // Environment.GetCommandLineArgs, which is why the exe is run instead of calling
            // PayMasterStart.Main directly.
            il.Emit(OpCodes.Call, typeof(PayMasterStart).GetMethod(nameof(PayMasterStart.Main)));
            il.Emit(OpCodes.Ret);
            type.CreateType();
            // WindowApplication marks the exe as a GUI program; the entry point must be set before
            // Save writes the file.
            assembly.SetEntryPoint(main, PEFileKinds.WindowApplication);
            assembly.Save(exe);
            // The child reads its application config from the exe name plus .config, so
            // PayMaster's config is copied under the new name and overwritten on each run.
            File.Copy(Path.Combine(dir, "PayMaster.exe.config"), Path.Combine(dir, exe + ".config"), true);
            return exe;
        });

        /// <summary>
        /// 利用者と同じく exe のフォルダで「mono 起動exe [社員No]」を実行し、Program.Main の結果(標準出力)を返します。
        /// </summary>
        private static string Start(params string[] args)
        {
            string dir = AppDomain.CurrentDomain.BaseDirectory;
            // The arguments are joined with single spaces, which is enough for the numeric
            // employee ids passed here.
            ProcessStartInfo info = new ProcessStartInfo("mono", string.Join(" ", new[] { StartExe.Value }.Concat(args)))
            {
                WorkingDirectory = dir,
                UseShellExecute = false,
                RedirectStandardOutput = true,
                StandardOutputEncoding = Encoding.UTF8,
            };
            // MONO_IOMAP=all lets Mono resolve Windows-style paths, such as backslash-separated
            // relative paths, in the child process.
            info.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process process = Process.Start(info))
            {
                // Standard output is read asynchronously before waiting, so a full output pipe
                // cannot block the child while the parent waits for it to exit.
                System.Threading.Tasks.Task<string> output = process.StandardOutput.ReadToEndAsync();
                bool exited = process.WaitForExit(60000);
                if (!exited)
                {
                    // A child still running after 60 seconds is killed so it does not outlive the
                    // test, and the assertion below then fails.
                    process.Kill();
                }
                Assert.True(exited, "PayMaster が終了しません");
                Assert.Equal(0, process.ExitCode);
                // After a normal exit the pipe is closed, so Result completes with the whole
                // output.
                return output.Result;
            }
        }

        /// <summary>
        /// 社員Noの引数なしは「ログイン画面から起動して下さい。」で終了、登録済みの社員Noは
        /// LoginUserData.StaffData に読んでメイン画面を開き、未登録の社員Noはメッセージで終了する
        /// </summary>
        [Fact]
        public void 起動_社員Noの引数で社員情報を読みメイン画面を開く()
        {
            FormTestSupport.UseProgramSettings();
            // Both ids are deleted first so that 社員No + 1 is certainly unregistered and 社員No holds
            // only the row inserted here.
            FormTestSupport.Sql(
                $"delete from 社員マスター where 社員id in ({社員No}, {社員No + 1})",
                $"insert into 社員マスター (社員id, 氏名) values ({社員No}, '起動 花子')");
            try
            {
                // With no argument Program.Main shows only the message and no main window, so the
                // output holds one message line and no staff data.
                Assert.Equal(
                    "メッセージ ログイン画面から起動して下さい。\n社員 なし\n",
                    Start());
                // With a registered id the main window opens, the child records its name and
                // closes it, and StaffData holds the inserted row.
                Assert.Equal(
                    $"画面 PayMaster\n社員 {社員No} 起動 花子\n",
                    Start(社員No.ToString()));
                Assert.Equal(
                    $"メッセージ 社員No({社員No + 1})は社員マスターに登録されていません。\n社員 なし\n",
                    Start((社員No + 1).ToString()));
            }
            finally
            {
                // Only 社員No is removed, because 社員No + 1 is never inserted.
                FormTestSupport.Sql($"delete from 社員マスター where 社員id = {社員No}");
            }
        }

        /// <summary>
        /// メイン画面のボタンで売上入力と入金金額突合せを開く。CM モードではメイン画面と入金金額突合せが
        /// CM の背景色になる
        /// </summary>
        [Theory]
        [InlineData("NORMAL")]
        [InlineData(CommonConstantClass.APP_MODE_CM)]
        public void メイン画面_ボタンで各画面を開く(string appMode)
        {
            FormTestSupport.UseProgramSettings();
            // The mode is changed in the loaded settings before the main form is constructed, so
            // the form sees the mode under test.
            SetAppMode(appMode);
            bool cm = appMode == CommonConstantClass.APP_MODE_CM;
            List<Form> opened = new List<Form>();

            using (global::PayMaster.PayMaster main = new global::PayMaster.PayMaster())
            {
                main.Show();
                List<string> messages = FormTestSupport.Run(() =>
                {
                    // Both clicks run inside Run, so each form the buttons open is handed to the
                    // responder and then closed before the next click continues.
                    Get<Button>(main, "btn_SalesInput").PerformClick();
                    Get<Button>(main, "btn_PaymentDiff").PerformClick();
                }, form =>
                {
                    opened.Add(form);
                    Assert.Same(main, form.Owner);
                    if (form is SalesInputForm)
                    {
                        // The sales input form is flagged so that Run's Close does not raise the
                        // exit confirmation, which would add a message and fail the Assert.Empty
                        // below.
                        Set(form, "_isClose", true);
                    }
                });

                Assert.Empty(messages);
                // The order checks that the sales form opened before the payment form, matching
                // the click order.
                Assert.Equal(new[] { typeof(SalesInputForm), typeof(PaymentDiff.PaymentDiffForm) }, opened.Select(f => f.GetType()));
                Assert.All(opened, f => Assert.True(f.IsDisposed));
                // In CM mode both the main form and the payment form must use CM_FORM_COLOR; in
                // NORMAL mode neither may.
                Assert.Equal(cm, main.BackColor == CommonConstantClass.CM_FORM_COLOR);
                Assert.Equal(cm, opened[1].BackColor == CommonConstantClass.CM_FORM_COLOR);
            }
        }

        /// <summary>
        /// 設定の Mode.AppMode を変えます(ini の [mode] AppMode を書き換えたのと同じ)
        /// </summary>
        private static void SetAppMode(string appMode)
        {
            object settings = CommonClassLib.Globals.InitParam;
            // _mode is read as object; if it is a struct this is a boxed copy, SetValue changes
            // that box, and the Set below writes the changed box back into InitParam.
            object mode = Get<object>(settings, "_mode");
            mode.GetType().GetField("AppMode").SetValue(mode, appMode);
            Set(settings, "_mode", mode);
        }
    }

    /// <summary>
    /// 起動のテストで子プロセスとして実行する PayMaster(Program.Main)。開いた MessageBox の本文とメイン画面を記録して閉じ、
    /// 最後に LoginUserData.StaffData を標準出力に書きます。
    /// </summary>
    public static class PayMasterStart
    {
        public static void Main()
        {
            // Output is UTF-8 without a byte order mark and uses "\n" line ends, matching the
            // strings the start test expects; AutoFlush writes each line at once.
            StreamWriter output = new StreamWriter(Console.OpenStandardOutput(), new UTF8Encoding(false)) { NewLine = "\n", AutoFlush = true };
            // Program.Main is non-public in the PayMaster assembly, so it is reached by
            // reflection.
            MethodInfo main = typeof(global::PayMaster.PayMaster).Assembly.GetType("PayMaster.Program").GetMethod("Main", BindingFlags.Static | BindingFlags.NonPublic);
            // Run records every message box and hands each other window to the responder, which
            // prints its name; Run then closes it so Main can return.
            List<string> messages = FormTestSupport.Run(() => main.Invoke(null, null), form => output.WriteLine("画面 " + form.Name));
            // Message lines are printed after all window lines, because Run returns the messages
            // only when Main has finished.
            foreach (string message in messages)
            {
                output.WriteLine("メッセージ " + message);
            }
            StaffData staff = LoginUserData.StaffData;
            // A null StaffData means no employee was loaded, printed as なし.
            output.WriteLine("社員 " + (staff == null ? "なし" : staff.社員ID + " " + staff.氏名));
        }
    }
}
