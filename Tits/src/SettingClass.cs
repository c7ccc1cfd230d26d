/*
 * Holds the application settings in memory, loaded from Properties.Settings.Default when
 * constructed. Save writes them back only when IsDirty is set. NewSQL keeps the three most recent
 * SQL strings, newest in SQL1.
 */
using System.Windows.Forms;

namespace Tits {
    public class SettingClass {
        public bool IsDirty {
            get;
            set;
        }

        /// <summary>
        /// Built from the user application data folder and the DBFile setting. Save does not write
        /// it back.
        /// </summary>
        public string DBPath {
            get;
            set;
        }

        public int FormWidth {
            get;
            set;
        }

        public int FormHeight {
            get;
            set;
        }

        public bool AutoConnect {
            get;
            set;
        }

        public short IconSize {
            get;
            set;
        }

        public string SQL1 {
            get;
            set;
        }

        public string SQL2 {
            get;
            set;
        }

        public string SQL3 {
            get;
            set;
        }

        public int SplitterDistance {
            get;
            set;
        }

        public bool WebMinimized {
            get;
            set;
        }

        public bool WebAutoStart {
            get;
            set;
        }


        /// <summary>
        /// Starts clean. Changes made through the property setters do not set IsDirty, so callers
        /// must set it for Save to store them.
        /// </summary>
        public SettingClass() {
            IsDirty = false;
            DBPath = Application.UserAppDataPath + "\\" + Properties.Settings.Default.DBFile;
            FormWidth = Properties.Settings.Default.Width;
            FormHeight = Properties.Settings.Default.Height;
            AutoConnect = Properties.Settings.Default.AutoConnect;
            IconSize = Properties.Settings.Default.IconSize;
            SQL1 = Properties.Settings.Default.SQL1;
            SQL2 = Properties.Settings.Default.SQL2;
            SQL3 = Properties.Settings.Default.SQL3;
            SplitterDistance = Properties.Settings.Default.SplitterDistance;
            WebAutoStart = Properties.Settings.Default.WebAutoStart;
            WebMinimized = Properties.Settings.Default.WebMinimized;
        }

        public void Save() {
            if (IsDirty) {
                Properties.Settings.Default.Width = FormWidth;
                Properties.Settings.Default.Height = FormHeight;
                Properties.Settings.Default.AutoConnect = AutoConnect;
                Properties.Settings.Default.IconSize = IconSize;
                Properties.Settings.Default.SQL1 = SQL1;
                Properties.Settings.Default.SQL2 = SQL2;
                Properties.Settings.Default.SQL3 = SQL3;
                Properties.Settings.Default.SplitterDistance = SplitterDistance;
                Properties.Settings.Default.WebAutoStart = WebAutoStart;
                Properties.Settings.Default.WebMinimized = WebMinimized;
                Properties.Settings.Default.Save();
            }
        }

        /// <summary>
        /// Shifts the history down by one. For example, with a, b and c in SQL1 to SQL3,
        /// NewSQL("d") leaves d, a and b, and c is dropped.
        /// </summary>
        public void NewSQL(string sql) {
            SQL3 = SQL2;
            SQL2 = SQL1;
            SQL1 = sql;
            IsDirty = true;
        }
    }
}
