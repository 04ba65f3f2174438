/*
 * Starts the application only after setup succeeds. It reads the settings file next to the
 * executable into shared globals and builds the shared database accessor from them. It then loads
 * the logged-in user's staff data using the staff number in the first command-line argument, and
 * only then runs the main form. Any exception in that chain is shown in an error message box and
 * the form is never opened.
 */
using System;
using System.Windows.Forms;

namespace PayMaster
{
    static class Program
    {
        /// <summary>
        /// アプリケーションのメイン エントリ ポイントです。
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);


            //アプリケーション起動時の設定ファイル取得処理、ログイン情報の存在チェック
            if (Application_Startup() == true)
            {

                //PayMasterフォームを起動
                Application.Run(new PayMaster());
            }
        }

        #region アプリケーション起動時イベント

        /// <summary>
        /// Returns true only when every step in the try block completed; Main treats false as "exit
        /// without showing a form".
        /// </summary>
        private static bool Application_Startup()
        {
            try
            {
                //設定情報の取得
                string appPath = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetEntryAssembly().Location);
                // The settings path is built from the entry assembly's folder, so it does not
                // depend on the working directory.
                string configPath = appPath + "\\" + CommonClassLib.Globals.InitFileName;

                ////取得した初期情報を格納
                CommonClassLib.Globals.InitParam = new CommonClassLib.Initialize.InitializingInfo(configPath);
                CommonClassLib.Globals.InitParam.Read();

                //DBアクセッサのグローバルオブジェクトを生成
                CommonClassLib.Globals.Accessor = new CommonClassLib.Accessor.Accessor(CommonClassLib.Globals.InitParam);


                //引数を取得
                String[] cmdParam = Environment.GetCommandLineArgs();

                //ログイン画面から起動する検査
                //ログイン画面のmainから起動した場合、引数を持たない為、エラーを出力して終了する
                if (cmdParam.Length == 1)
                {
                    // GetCommandLineArgs puts the executable path at index 0, so a length of 1
                    // means no staff number was passed.
                    throw new Exception("ログイン画面から起動して下さい。");
                }


                //ログイン情報の取得
                //ログイン画面からの引数で社員Noを取得 
                CommonProcessLib.Types.LoginUserData.StaffData = CommonProcessLib.Process.StaffInfo.GetData(int.Parse(cmdParam[1]));

                // Reached only after the staff lookup succeeded; an int.Parse failure on a
                // non-numeric argument lands in the catch instead.
                return true;
            }
            catch (Exception er)
            {
                MessageBox.Show(er.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error,
                                MessageBoxDefaultButton.Button1);
                return false;
            }
        }
        #endregion アプリケーション起動時イベント
    }
}
