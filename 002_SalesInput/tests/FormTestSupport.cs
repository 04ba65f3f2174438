using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using CommonClassLib.Initialize;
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
        /// Program.Application_Startup と同じく、exe のフォルダ(テストの出力フォルダ)の app_setting.ini を読み、
        /// Globals.InitParam と Globals.Accessor を設定します。exe のフォルダから起動したときと同じく、
        /// カレントフォルダを exe のフォルダにし、ini の相対パス(.\log、.\nas)のフォルダを作成します。
        /// SalesInputForm の静的フィールドが Globals.InitParam を読むため、SalesInputForm を作る前に必ず呼びます
        /// (設定なしで一度作ると、そのテストの実行中は型の初期化エラーのままになります)。
        /// </summary>
        public static void UseProgramSettings()
        {
            string appPath = AppDomain.CurrentDomain.BaseDirectory;
            Directory.SetCurrentDirectory(appPath);
            Directory.CreateDirectory(Path.Combine(appPath, "log"));
            Directory.CreateDirectory(Path.Combine(appPath, "nas"));

            CommonClassLib.Globals.InitFileName = "app_setting.ini";
            CommonClassLib.Globals.InitParam = new InitializingInfo(Path.Combine(appPath, CommonClassLib.Globals.InitFileName));
            CommonClassLib.Globals.InitParam.Read();
            CommonClassLib.Globals.Accessor = new CommonClassLib.Accessor.Accessor(CommonClassLib.Globals.InitParam);
        }

        /// <summary>
        /// 売上入力画面が開くのに要るマスター(区分マスターの敬称・税区分・課税方法・単位、2019-10-01 から今日までの消費税テーブル 10%)を、
        /// 無ければ登録します(テスト間で共有し、削除しません)。
        /// </summary>
        public static void UseSalesMasters()
        {
            Sql("insert into 区分マスター (区分id, 区分コード, 名称) values" +
                " (1, 1, '様'), (1, 2, '御中')," +
                " (2, 1, '明細ごと'), (2, 2, '伝票ごと'), (2, 3, '内税')," +
                " (3, 1, '外税'), (3, 2, '内税'), (3, 3, '免税')," +
                " (4, 1, '式'), (4, 2, '個')" +
                " on conflict do nothing",
                "insert into 消費税テーブル (消費税, 税率, 税, 税開始日付, 税終了日付)" +
                " select 1.1, 0.1, 11, '2019-10-01', '2099-12-31'" +
                " where not exists (select 1 from 消費税テーブル where 税開始日付 <= '2019-10-01' and 税終了日付 >= current_date)");
        }

        /// <summary>
        /// テストのデータを用意・削除する SQL を順に実行します(UseProgramSettings の後)。
        /// </summary>
        public static void Sql(params string[] statements)
        {
            var db = CommonClassLib.Globals.Accessor.PostgreSQL;
            db.Connect();
            try
            {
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
            List<string> messages = new List<string>();
            Exception failure = null;
            HashSet<Form> seen = new HashSet<Form>(Application.OpenForms.Cast<Form>());

            using (Timer timer = new Timer { Interval = 50 })
            {
                timer.Tick += (s, e) =>
                {
                    Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => !seen.Contains(f) && f.Visible);
                    if (form == null)
                    {
                        return;
                    }
                    seen.Add(form);
                    if (IsMessageBox(form))
                    {
                        messages.Add((string)form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(form));
                        form.DialogResult = answer;
                        return;
                    }
                    form.BeginInvoke((MethodInvoker)delegate
                    {
                        try
                        {
                            respond?.Invoke(form);
                        }
                        catch (Exception er)
                        {
                            failure = failure ?? er;
                        }
                        finally
                        {
                            if (!form.IsDisposed && form.Visible)
                            {
                                form.Close();
                            }
                        }
                    });
                };
                timer.Start();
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
                ComboBox fileName = controls.OfType<ComboBox>().Single(c => c.DropDownStyle == ComboBoxStyle.DropDown && c.GetType() == typeof(ComboBox));
                fileName.Text = path;
                ((IButtonControl)form.AcceptButton ?? controls.OfType<Button>().Single(b => b.Text == "Save")).PerformClick();
            };
        }

        /// <summary>
        /// Mono の MessageBox(MessageBoxForm)か
        /// </summary>
        public static bool IsMessageBox(Form form)
        {
            return form.GetType().Name == "MessageBoxForm";
        }
    }
}
