namespace Tits
{
    /// <summary>
    /// データベースアクセス用クラス
    /// </summary>
    public partial class TitleClass
    {
        /// <summary>
        /// オブジェクト区分（types テーブルの code）。0 はファイル
        /// </summary>
        public enum titleType
        {
            DIRECTORY = 1,
            FLOPPY_DISK = 2,
            URL = 3,
        }

        /// <summary>
        /// データベースのレコード
        /// </summary>
        public class TitleRecord
        {
            /// <summary> 番号 </summary>
            public int n;

            /// <summary> タイトル </summary>
            public string caption;

            /// <summary> パス </summary>
            public string path;

            /// <summary> サムネイル </summary>
            public string image;

            /// <summary> グループ・作者 </summary>
            public string author;

            /// <summary> 分類 </summary>
            public string category;

            /// <summary> 情報 </summary>
            public string info;

            /// <summary> Typeテーブルの番号 </summary>
            public int type;

            /// <summary> タグ </summary>
            public int tag;

            /// <summary> タイムスタンプ </summary>
            public int tstamp;

            public TitleRecord()
            {
                n = -1;
                caption = "";
                path = "";
                image = "";
                author = "";
                category = "";
                info = "";
                type = 0;
                tag = 0;
                tstamp = 0;
            }
        }
    }
}
