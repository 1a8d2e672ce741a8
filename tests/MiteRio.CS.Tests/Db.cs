/*
 * Start runs the program's start-up at most once per test process. Exec opens a new PostgreSQL
 * connection for each call, built from the DB section of MiteRio.ini beside the test binaries, and
 * runs one statement with positional parameters. Parallel test runs are switched off for the whole
 * assembly because tests share database rows and static globals.
 */
using System;
using Npgsql;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace MiteRio.CS.Tests
{
    /// <summary>テストの準備: 起動処理 (StartUp.Init) で FK01 と gcnnMain を設定し、テスト用の行をパラメータ付きSQLで作る。</summary>
    public static class Db
    {
        /// <summary>
        /// Set only after Init returns 0, so a failed start-up throws with its message and is tried
        /// again on the next Start call.
        /// </summary>
        static bool init;

        public static void Start()
        {
            if (init) return;
            string err = "";
            if (StartUp.Init("TEST", new string[0], ref err) != 0) throw new Exception(err);
            init = true;
        }

        /// <summary>パラメータ @p0, @p1 ... に値を入れて実行する</summary>
        public static void Exec(string sql, params object[] values)
        {
            Start();
            string ini = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MiteRio.ini");
            Func<string, string> v = k => { string s = ""; Com05.Com05_IniGet(ini, "DB", k, ref s); return s; };
            using (var cnn = new NpgsqlConnection($"Host={v("Host")};Port={v("Port")};Database={v("Database")};Username={v("User")};Password={v("Password")}"))
            {
                cnn.Open();
                using (var cmd = new NpgsqlCommand(sql, cnn))
                {
                    for (int i = 0; i < values.Length; i++) cmd.Parameters.AddWithValue("p" + i, values[i]);
                    cmd.ExecuteNonQuery();
                }
            }
        }
    }
}
