/*
 * Shared helpers for the form tests: they load the program's ini settings into the process-wide
 * Globals, run SQL that prepares and removes test rows, read and call non-public members by
 * reflection, and answer modal windows so a test can run unattended. Run is the centre: while a
 * test action runs, a WinForms timer watches Application.OpenForms, records and answers each
 * message box, and hands any other dialog to a responder such as SaveAs before closing it.
 * UseProgramSettings has to come before Sql and before any SalesInputForm is built, because both
 * read Globals.InitParam or Globals.Accessor. Tests that share the Globals collection run one at a
 * time, since they rewrite the same global settings and current directory.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows.Forms;
using CommonClassLib.Initialize;
using DatType.SalesInput;
using NPOI.HSSF.UserModel;
using Xunit;

namespace SalesInput.Tests
{
    /// <summary>
    /// Globals を設定するテストを1つずつ実行するためのコレクション
    /// </summary>
    [CollectionDefinition(FormTestSupport.Globals, DisableParallelization = true)]
    public class GlobalsCollection
    {
    }

    /// <summary>
    /// 画面のテストの共通処理(設定の読込み、MessageBox・ダイアログの応答)。表示が必要です(xvfb-run -a)。
    /// </summary>
    public static class FormTestSupport
    {
        /// <summary>Globals を設定するテストの [Collection] 名</summary>
        public const string Globals = "Globals";

        /// <summary>
        /// Instance non-public lookup finds private members declared on the object's own runtime
        /// type and protected or internal ones it inherits, but not private members of a base
        /// class.
        /// </summary>
        private const BindingFlags Private = BindingFlags.Instance | BindingFlags.NonPublic;

        #region 非公開メンバー

        /// <summary>
        /// 非公開フィールド(画面のコントロール、データ)の値を取得します
        /// </summary>
        /// <param name="target">画面などのオブジェクト</param>
        /// <param name="name">フィールド名</param>
        public static T Get<T>(object target, string name)
        {
            // An unknown field name gives a null FieldInfo, so the call fails with
            // NullReferenceException rather than an assertion message; a wrong T fails in the
            // cast.
            return (T)target.GetType().GetField(name, Private).GetValue(target);
        }

        /// <summary>
        /// 非公開フィールドに値を設定します
        /// </summary>
        /// <param name="target">画面などのオブジェクト</param>
        /// <param name="name">フィールド名</param>
        /// <param name="value">値</param>
        public static void Set(object target, string name, object value)
        {
            // The value is not converted, so it must already match the field's type or SetValue
            // throws ArgumentException.
            target.GetType().GetField(name, Private).SetValue(target, value);
        }

        /// <summary>
        /// 非公開(protected を含む)メソッドを引数の型で選んで呼び、戻り値を返します。メソッドの例外はそのまま投げます
        /// </summary>
        /// <param name="target">画面などのオブジェクト</param>
        /// <param name="name">メソッド名</param>
        /// <param name="args">引数</param>
        public static object Call(object target, string name, params object[] args)
        {
            try
            {
                // The overload is chosen from each argument's runtime type, so a null argument
                // fails in a.GetType(); protected members such as DataGridView.OnKeyDown are found
                // because Private includes NonPublic.
                return target.GetType().GetMethod(name, Private, null, args.Select(a => a.GetType()).ToArray(), null).Invoke(target, args);
            }
            catch (TargetInvocationException er)
            {
                // The inner exception is rethrown with its original stack trace, so a test sees
                // the form's own exception type instead of TargetInvocationException.
                ExceptionDispatchInfo.Capture(er.InnerException).Throw();
                // Capture(...).Throw() never returns, but C# cannot see that, so this rethrow
                // gives the catch block a path that ends in a throw.
                throw;
            }
        }

        #endregion

        #region 売上入力画面

        /// <summary>
        /// 設定を読み、画面を開く(Load で一覧を取得)。開くときの MessageBox は無いこと
        /// </summary>
        public static SalesInputForm OpenSalesInput()
        {
            UseProgramSettings();
            SalesInputForm form = new SalesInputForm();
            // Show runs Load, and any message box opened there is answered by Run and returned, so
            // an empty list means Load raised none.
            Assert.Empty(Run(() => form.Show()));
            return form;
        }

        /// <summary>
        /// 売上入力画面を終了確認なしで閉じる(閉じていれば何もしない)。閉じるときの MessageBox は無いこと
        /// </summary>
        public static void CloseSalesInput(SalesInputForm form)
        {
            // Tests call this from finally after the form may already have closed itself, so a
            // disposed form is skipped.
            if (form.IsDisposed)
            {
                return;
            }
            // Without this flag, Close asks for confirmation, as the closing test shows, and the
            // Assert.Empty below would fail.
            Set(form, "_isClose", true);
            Assert.Empty(Run(() => form.Close()));
            // Dispose after Close releases the form's handles.
            form.Dispose();
        }

        /// <summary>
        /// 明細を画面のグリッドと明細データ(_SalesListDatas)に追加します(合計は再計算しません)
        /// </summary>
        public static void AddSalesLine(SalesInputForm form, SalesInputData line)
        {
            // setGridData takes a SalesInputData, and Call finds it by that argument type; the
            // list add keeps grid rows and _SalesListDatas the same length.
            Call(form, "setGridData", line);
            Get<List<SalesInputData>>(form, "_SalesListDatas").Add(line);
        }

        #endregion

        /// <summary>
        /// 出力された .xls を NPOI で読みます
        /// </summary>
        public static HSSFWorkbook ReadBook(string path)
        {
            using (FileStream stream = File.OpenRead(path))
            {
                // The workbook is built from the stream inside the using, so the file is closed
                // again when the method returns.
                return new HSSFWorkbook(stream);
            }
        }

        /// <summary>
        /// Program.Application_Startup と同じく、exe のフォルダ(テストの出力フォルダ)の app_setting.ini を読み、
        /// Globals.InitParam と Globals.Accessor を設定します。exe のフォルダから起動したときと同じく、
        /// カレントフォルダを exe のフォルダにし、ini の相対パス(.\log、.\nas)のフォルダを作成します。
        /// SalesInputForm の静的フィールドが Globals.InitParam を読むため、SalesInputForm を作る前に必ず呼びます
        /// (設定なしで一度作ると、そのテストの実行中は型の初期化エラーのままになります)。
        /// </summary>
        public static void UseProgramSettings()
        {
            string appPath = AppDomain.CurrentDomain.BaseDirectory;
            // Relative paths in the ini and the form's output paths resolve against the current
            // directory, so it is set to the test output folder first.
            Directory.SetCurrentDirectory(appPath);
            Directory.CreateDirectory(Path.Combine(appPath, "log"));
            Directory.CreateDirectory(Path.Combine(appPath, "nas"));

            CommonClassLib.Globals.InitFileName = "app_setting.ini";
            CommonClassLib.Globals.InitParam = new InitializingInfo(Path.Combine(appPath, CommonClassLib.Globals.InitFileName));
            // Read fills InitParam before the Accessor is built from it; swapping these two steps
            // would give the Accessor unread settings.
            CommonClassLib.Globals.InitParam.Read();
            CommonClassLib.Globals.Accessor = new CommonClassLib.Accessor.Accessor(CommonClassLib.Globals.InitParam);
        }

        /// <summary>
        /// テストのデータを用意・削除する SQL を順に実行します(UseProgramSettings の後)。
        /// </summary>
        public static void Sql(params string[] statements)
        {
            var db = CommonClassLib.Globals.Accessor.PostgreSQL;
            // Each call opens and closes its own connection, so Sql can be used on its own in
            // setup and in finally blocks.
            db.Connect();
            try
            {
                // Statements run in the given order; if one throws, the rest are skipped and the
                // connection is still closed.
                foreach (string sql in statements)
                {
                    db.ExcuteSql(sql);
                }
            }
            finally
            {
                db.Disconnect();
            }
        }

        /// <summary>
        /// action を実行し、その間に開いたモーダルの画面を閉じます。MessageBox は本文を記録して answer で閉じ、
        /// それ以外の画面(ShowDialog の画面、ファイルダイアログ)は respond を呼んでから、開いたままなら閉じます。
        /// respond は画面のメッセージループから呼ばれるため、その中でさらに MessageBox を開いても閉じられます。
        /// 戻り値は開いた MessageBox の本文(開いた順)です。
        /// </summary>
        /// <param name="action">画面を開くかもしれない処理</param>
        /// <param name="respond">開いた画面への応答(null可)</param>
        /// <param name="answer">MessageBox の応答</param>
        public static List<string> Run(Action action, Action<Form> respond = null, DialogResult answer = DialogResult.OK)
        {
            // Message texts are collected in the order the boxes open, across nested dialogs.
            List<string> messages = new List<string>();
            Exception failure = null;
            // Forms already open before the action, such as a main window shown by the test, are
            // marked as seen so they are never answered or closed.
            HashSet<Form> seen = new HashSet<Form>(Application.OpenForms.Cast<Form>());

            // A WinForms timer ticks on the UI thread, and a modal dialog's own message loop keeps
            // dispatching those ticks, so the handler runs while the action is blocked inside
            // ShowDialog or MessageBox.Show.
            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    // LastOrDefault picks the newest unseen visible form, which is the innermost
                    // modal when dialogs are nested.
                    Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => !seen.Contains(f) && f.Visible);
                    if (form == null)
                    {
                        return;
                    }
                    // Marking the form first keeps later ticks from answering the same window
                    // twice while it is still closing.
                    seen.Add(form);
                    if (IsMessageBox(form))
                    {
                        // msgbox_text is a private field of the platform's message box form.
                        messages.Add(Get<string>(form, "msgbox_text"));
                        // Setting DialogResult on a modal form ends its ShowDialog loop, so the
                        // caller receives answer as the message box result.
                        form.DialogResult = answer;
                        return;
                    }
                    // BeginInvoke queues the responder on the dialog's message loop, so the tick
                    // returns at once and a message box opened inside respond is still caught by
                    // later ticks.
                    form.BeginInvoke((MethodInvoker)delegate
                    {
                        try
                        {
                            respond?.Invoke(form);
                        }
                        catch (Exception er)
                        {
                            // Only the first responder exception is kept; it is rethrown after the
                            // action ends, because throwing inside the queued delegate would
                            // escape into the dialog's message loop.
                            failure = failure ?? er;
                        }
                        finally
                        {
                            // The responder may already have closed the dialog, for example by
                            // clicking Save, so Close is called only when the form is still open.
                            if (!form.IsDisposed && form.Visible)
                            {
                                form.Close();
                            }
                        }
                    });
                };
                timer.Start();
                // The action runs synchronously on this thread; the timer is disposed when the
                // using ends, so no tick fires after Run returns.
                action();
            }
            if (failure != null)
            {
                throw new InvalidOperationException("画面への応答に失敗しました: " + failure.Message, failure);
            }
            return messages;
        }

        /// <summary>
        /// ファイルの保存ダイアログ(Mono の SaveFileDialog の画面)に、利用者と同じくファイル名を入力して保存を押す応答
        /// </summary>
        /// <param name="path">保存先のフルパス</param>
        public static Action<Form> SaveAs(string path)
        {
            return form =>
            {
                List<Control> controls = form.Controls.Cast<Control>().ToList();
                // The file name box is told apart as the only plain ComboBox with the DropDown
                // style; Single throws if a dialog layout has none or several.
                ComboBox fileName = controls.OfType<ComboBox>().Single(c => c.DropDownStyle == ComboBoxStyle.DropDown && c.GetType() == typeof(ComboBox));
                // The dialog's AcceptButton is clicked when set, otherwise the button captioned
                // Save, as a user pressing Enter or Save would.
                fileName.Text = path;
                ((IButtonControl)form.AcceptButton ?? controls.OfType<Button>().Single(b => b.Text == "Save")).PerformClick();
            };
        }

        /// <summary>
        /// Mono の MessageBox(MessageBoxForm)か
        /// </summary>
        public static bool IsMessageBox(Form form)
        {
            // Message boxes are recognised by the type name alone, because that type is not
            // public.
            return form.GetType().Name == "MessageBoxForm";
        }
    }
}
