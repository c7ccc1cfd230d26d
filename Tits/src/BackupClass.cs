/*
 * Exports four tables of an OleDb database to Shift_JIS text files and loads them back. Backup and
 * Restore pick the routine from the table name, compared case-insensitively, and return false for
 * any other name. Titles rows are written tab-separated and read back by splitting on tabs.
 * Categories, types and programs are written as INSERT statements with single-quoted text, which
 * ParseInsertValues turns back into values for parameterized inserts. All work runs on the one
 * command object taken at construction, and an OleDbException sets ErrorMessage and makes the call
 * return false.
 */
using System;
using System.Collections.Generic;
using System.Data.OleDb;
using System.IO;
using System.Text;

namespace Tits {
    public class BackupClass {
        /// <summary>
        /// Shared with Document.titles, so every routine overwrites its CommandText and clears its
        /// Parameters rather than assuming a clean state.
        /// </summary>
        private OleDbCommand command1;
        /// <summary>
        /// Holds the message of the last caught OleDbException; it is not reset on success, so read
        /// it only after a false result.
        /// </summary>
        public string ErrorMessage = "";

        public BackupClass() {
            command1 = Document.titles.CommandObject;
        }

        /// <summary>
        /// criteria is used only for the titles table, where it is appended after WHERE. An
        /// unrecognised table name writes no file and returns false.
        /// </summary>
        public bool Backup(string tableName, string fileName, string criteria) {
            bool result;
            switch (tableName.ToUpper()) {
                case "TITLES":
                    result = BackupTitles(fileName, criteria);
                    break;
                case "CATEGORIES":
                    result = backupCategories(fileName);
                    break;
                case "TYPES":
                    result = backupTypes(fileName);
                    break;
                case "PROGRAMS":
                    result = backupPrograms(fileName);
                    break;
                default:
                    result = false;
                    break;
            }
            return result;
        }

        /// <summary>
        /// overwrite is used only for titles; the other three tables are always emptied before
        /// loading.
        /// </summary>
        public bool Restore(string tableName, string fileName, bool overwrite) {
            bool result;
            switch (tableName.ToUpper()) {
                case "TITLES":
                    result = RestoreTitles(fileName, overwrite);
                    break;
                case "CATEGORIES":
                    result = restore(fileName, "CATEGORIES");
                    break;
                case "TYPES":
                    result = restore(fileName, "TYPES");
                    break;
                case "PROGRAMS":
                    result = restore(fileName, "PROGRAMS");
                    break;
                default:
                    result = false;
                    break;
            }
            return result;
        }

        /// <summary>
        /// Doubles each single quote, so that ParseInsertValues can read it back as one quote. For
        /// example, It's becomes It''s.
        /// </summary>
        private static string Quote(string value) {
            return value.Replace("'", "''");
        }

        /// <summary>
        /// Returns the column values of one backed-up INSERT line, as int or string, or null if the
        /// line does not match. For example, "INSERT INTO types VALUES(3, 'It''s');" gives [3,
        /// "It's"].
        /// </summary>
        private static object[] ParseInsertValues(string line, string tableName) {
            string prefix = "INSERT INTO " + tableName + " VALUES(";
            // The prefix match ignores case, because restore passes upper-case names such as TYPES
            // while the backups write lower-case ones.
            if (!line.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) || !line.EndsWith(");")) {
                return null;
            }
            // Drops the prefix and the closing ");", leaving only the comma-separated values.
            string body = line.Substring(prefix.Length, line.Length - prefix.Length - 2);
            List<object> values = new List<object>();
            int i = 0;
            while (true) {
                while (i < body.Length && body[i] == ' ') i++;
                // A value opening with a quote is read as text up to the next single quote that is
                // not doubled. Reaching the end of the body first means the quote was never
                // closed, so the line is rejected.
                if (i < body.Length && body[i] == '\'') {
                    StringBuilder text = new StringBuilder();
                    i++;
                    while (true) {
                        if (i >= body.Length) return null;
                        if (body[i] == '\'') {
                            // A doubled quote inside text stands for one literal quote.
                            if (i + 1 < body.Length && body[i + 1] == '\'') {
                                text.Append('\'');
                                i += 2;
                                continue;
                            }
                            i++;
                            break;
                        }
                        text.Append(body[i++]);
                    }
                    values.Add(text.ToString());
                } else {
                    // An unquoted value runs to the next comma and must parse as an int. An empty
                    // body, as in "VALUES();", fails this parse and returns null.
                    int end = body.IndexOf(',', i);
                    if (end < 0) end = body.Length;
                    int number;
                    if (!int.TryParse(body.Substring(i, end - i), out number)) return null;
                    values.Add(number);
                    i = end;
                }
                while (i < body.Length && body[i] == ' ') i++;
                // Ends after the last value. Anything other than a comma between values rejects
                // the line.
                if (i == body.Length) break;
                if (body[i] != ',') return null;
                i++;
            }
            return values.ToArray();
        }

        /// <summary>
        /// Each row becomes ten tab-separated fields. Column 0 and columns 7 to 9 are read as ints,
        /// and columns 1 to 6 as strings.
        /// </summary>
        private bool BackupTitles(string fileName, string criteria) {
            bool result = true;
            OleDbDataReader reader = null;
            try {
                // The false argument truncates any existing file. A failed run can therefore leave
                // a partial file in its place.
                using (StreamWriter writer = new StreamWriter(fileName, false, Encoding.GetEncoding("Shift_JIS"))) {
                    if (string.IsNullOrEmpty(criteria)) {
                        command1.CommandText = "SELECT * FROM titles";
                    } else {
                        command1.CommandText = "SELECT * FROM titles WHERE " + criteria;
                    }
                    reader = command1.ExecuteReader();
                    while (reader.Read()) {
                        object[] values = new object[10];
                        values[0] = reader.GetInt32(0);
                        values[1] = reader.GetString(1);
                        values[2] = reader.GetString(2);
                        values[3] = reader.GetString(3);
                        values[4] = reader.GetString(4);
                        values[5] = reader.GetString(5);
                        values[6] = reader.GetString(6);
                        values[7] = reader.GetInt32(7);
                        values[8] = reader.GetInt32(8);
                        values[9] = reader.GetInt32(9);
                        // Text is written without quoting, and RestoreTitles reads the fields back
                        // only by splitting on tabs.
                        string line = string.Format("{0}\t{1}\t{2}\t{3}\t{4}\t{5}\t{6}\t{7}\t{8}\t{9}", values);
                        writer.WriteLine(line);
                    }
                    writer.Close();
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                ErrorMessage = ex.Message;
            } finally {
                // A row that cannot be read leaves the reader open on the shared command otherwise.
                if (reader != null) reader.Close();
            }
            return result;
        }

        /// <summary>
        /// Writes one INSERT line per category with its single text column quoted, in the form that
        /// ParseInsertValues reads.
        /// </summary>
        private bool backupCategories(string fileName) {
            bool result = true;
            OleDbDataReader reader = null;
            try {
                using (StreamWriter writer = new StreamWriter(fileName, false, Encoding.GetEncoding("Shift_JIS"))) {
                    command1.CommandText = "SELECT * FROM categories";
                    reader = command1.ExecuteReader();
                    while (reader.Read()) {
                        object[] values = new object[1];
                        values[0] = Quote(reader.GetString(0));
                        string line = string.Format("INSERT INTO categories VALUES('{0}');", values);
                        writer.WriteLine(line);
                    }
                    writer.Close();
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                ErrorMessage = ex.Message;
            } finally {
                if (reader != null) reader.Close();
            }
            return result;
        }

        /// <summary>
        /// Writes an int id unquoted and a quoted name, so the parser rebuilds an int and a string.
        /// </summary>
        private bool backupTypes(string fileName) {
            bool result = true;
            OleDbDataReader reader = null;
            try {
                using (StreamWriter writer = new StreamWriter(fileName, false, Encoding.GetEncoding("Shift_JIS"))) {
                    command1.CommandText = "SELECT * FROM TYPES";
                    reader = command1.ExecuteReader();
                    while (reader.Read()) {
                        object[] values = new object[2];
                        values[0] = reader.GetInt32(0);
                        values[1] = Quote(reader.GetString(1));
                        string line = string.Format("INSERT INTO types VALUES({0}, '{1}');", values);
                        writer.WriteLine(line);
                    }
                    writer.Close();
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                ErrorMessage = ex.Message;
            } finally {
                if (reader != null) reader.Close();
            }
            return result;
        }

        /// <summary>
        /// Writes three quoted text columns per program.
        /// </summary>
        private bool backupPrograms(string fileName) {
            bool result = true;
            OleDbDataReader reader = null;
            try {
                using (StreamWriter writer = new StreamWriter(fileName, false, Encoding.GetEncoding("Shift_JIS"))) {
                    command1.CommandText = "SELECT * FROM PROGRAMS";
                    reader = command1.ExecuteReader();
                    while (reader.Read()) {
                        object[] values = new object[3];
                        values[0] = Quote(reader.GetString(0));
                        values[1] = Quote(reader.GetString(1));
                        values[2] = Quote(reader.GetString(2));
                        string line = string.Format("INSERT INTO programs VALUES('{0}', '{1}', '{2}');", values);
                        writer.WriteLine(line);
                    }
                    writer.Close();
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                ErrorMessage = ex.Message;
            } finally {
                if (reader != null) reader.Close();
            }
            return result;
        }

        /// <summary>
        /// The titles table is emptied only when overwrite is set; otherwise the rows are added to
        /// the existing ones.
        /// </summary>
        private bool RestoreTitles(string fileName, bool overwrite) {
            bool result = true;
            try {
                using (StreamReader reader = new StreamReader(fileName, Encoding.GetEncoding("Shift_JIS"))) {
                    if (overwrite) {
                        command1.CommandText = "DELETE FROM titles";
                        command1.ExecuteNonQuery();
                    }
                    string line;
                    while ((line = reader.ReadLine()) != null) {
                        string[] fields = line.Split(new char[] { '\t' });
                        // Only an id of exactly "0" is replaced with a number from
                        // Document.titles.GetNumber().
                        if (fields[0] == "0") {
                            fields[0] = Document.titles.GetNumber().ToString();
                        }
                        int id, value7, value8, value9;
                        // Columns 0, 7, 8 and 9 must parse as ints. The first line that fails
                        // stops the run, and the rows inserted before it remain.
                        if (!int.TryParse(fields[0], out id) || !int.TryParse(fields[7], out value7) ||
                            !int.TryParse(fields[8], out value8) || !int.TryParse(fields[9], out value9)) {
                            result = false;
                            break;
                        }
                        // OleDb binds ? markers by position, so the parameters must be added in
                        // column order; their names do not affect binding.
                        command1.CommandText = "INSERT INTO titles VALUES(?,?,?,?,?,?,?,?,?,?);";
                        command1.Parameters.Clear();
                        command1.Parameters.AddWithValue("@p0", id);
                        for (int i = 1; i <= 6; i++) {
                            command1.Parameters.AddWithValue("@p" + i.ToString(), fields[i]);
                        }
                        command1.Parameters.AddWithValue("@p7", value7);
                        command1.Parameters.AddWithValue("@p8", value8);
                        command1.Parameters.AddWithValue("@p9", value9);
                        // An insert that affects no row stops the run with false.
                        int inserted = command1.ExecuteNonQuery();
                        command1.Parameters.Clear();
                        if (inserted == 0) {
                            result = false;
                            break;
                        }
                        // After each inserted row, the largest n in pknumber is read and the table
                        // is set one higher; for example, 41 becomes 42.
                        command1.CommandText = "SELECT max(n) FROM pknumber";
                        int number = (int)command1.ExecuteScalar();
                        number++;
                        command1.CommandText = "UPDATE pknumber SET n = " + number.ToString();
                        command1.ExecuteNonQuery();
                    }
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                // The failing command text is added after a tab, to show which statement raised
                // the error.
                ErrorMessage = ex.Message + "\t" + command1.CommandText;
            } finally {
                // Clears parameters even after an exception, so none are left on the shared
                // command for its next user.
                command1.Parameters.Clear();
            }
            return result;
        }

        /// <summary>
        /// Empties the table once its file is open, then inserts every line with parameters. A
        /// parse or insert failure stops the run and leaves the table partly filled.
        /// </summary>
        private bool restore(string fileName, string tableName) {
            bool result = true;
            try {
                string line;
                using (StreamReader reader = new StreamReader(fileName, Encoding.GetEncoding("Shift_JIS"))) {
                    // The table is emptied only after the file has opened, so a missing file
                    // leaves the table untouched.
                    command1.CommandText = "DELETE FROM " + tableName;
                    command1.ExecuteNonQuery();
                    while ((line = reader.ReadLine()) != null) {
                        object[] values = ParseInsertValues(line, tableName);
                        if (values == null) {
                            result = false;
                            break;
                        }
                        // One ? marker is added for each parsed value, so the column count comes
                        // from the line itself.
                        string[] marks = new string[values.Length];
                        command1.Parameters.Clear();
                        for (int i = 0; i < values.Length; i++) {
                            marks[i] = "?";
                            command1.Parameters.AddWithValue("@p" + i.ToString(), values[i]);
                        }
                        // The parameters must already be attached in value order when this text
                        // runs, since OleDb matches them by position.
                        command1.CommandText = "INSERT INTO " + tableName + " VALUES(" + string.Join(", ", marks) + ");";
                        int count = command1.ExecuteNonQuery();
                        command1.Parameters.Clear();
                        if (count == 0) {
                            result = false;
                            break;
                        }
                    }
                    reader.Close();
                }
            } catch (OleDbException ex) {
                result = false;
                ErrorMessage = ex.Message;
            } finally {
                command1.Parameters.Clear();
            }
            return result;
        }
    }
}
