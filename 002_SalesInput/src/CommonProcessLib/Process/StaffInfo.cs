/*
 * Reads one employee's id and name from 社員マスター through the shared PostgreSQL accessor and returns
 * them as StaffData. It throws when no row exists.
 */
using System;
using System.Collections.Generic;
using System.Data;
using CommonClassLib;
using CommonClassLib.Accessor.Db;
using CommonClassLib.Types.Db;
using CommonProcessLib.Types;

namespace CommonProcessLib.Process
{
    /// <summary>
    /// 社員情報の取得
    /// </summary>
    public static class StaffInfo
    {
        /// <summary>
        /// 社員マスターから社員情報を取得します(Globals.Accessor を使います)。
        /// </summary>
        /// <param name="社員No">社員ID</param>
        /// <returns>社員情報</returns>
        /// <exception cref="Exception">社員マスターに登録されていない場合</exception>
        public static StaffData GetData(int 社員No)
        {
            PostgreSQLDbAccessor accessor = Globals.Accessor.PostgreSQL;

            string sql = "select 社員id, 氏名 from 社員マスター where 社員id = :parameter0";
            List<FieldValueType> parameters = new List<FieldValueType>
            {
                new FieldValueType(new FieldType("社員id", FieldType.fieldTypes._INTEGER, true, true, "社員ID"), 社員No),
            };

            DataRowCollection rows;
            // The connection is opened just for this query and closed in finally, so a failed
            // select still disconnects.
            accessor.Connect();
            try
            {
                rows = accessor.SelectBySql(sql, parameters);
            }
            finally
            {
                accessor.Disconnect();
            }

            if (rows.Count == 0)
            {
                throw new Exception(string.Format("社員No({0})は社員マスターに登録されていません。", 社員No));
            }

            // Only the first row is used. The (int) cast throws if 社員id is DBNull, while as string
            // turns a DBNull 氏名 into null.
            DataRow row = rows[0];
            return new StaffData
            {
                社員ID = (int)row["社員id"],
                氏名 = row["氏名"] as string,
            };
        }
    }
}
