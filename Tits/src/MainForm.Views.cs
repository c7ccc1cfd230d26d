/*
 * Drives the main window's views and menu commands over the titles database held in
 * Document.titles. Opening a database builds a two-level tree of categories and groups.
 * ShowListView then lists the selected node's groups or records, and ShowListViewAuthor keeps a
 * records list in the same order as the list items so that CurrentRecord can map the selected
 * index to a record. The list, tree and grid handlers enable buttons from the current selection,
 * and SelectTreeNode moves the tree to a group while remembering the previous node for the back
 * button. After an insert, update or duplicate, the handlers refresh the list, rebuild the tree
 * and then select the record's node again, since rebuilding clears the selection. Quick launch
 * buttons are loaded from and saved to an XML file in the user data folder.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Text;
using System.IO;
using System.Windows.Forms;
using Tits.Function;

namespace Tits
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// Rename needs any selected node, while moving and the icon commands need a node below the
        /// top level, that is a group. The &amp;&amp; on the Move line stops SelectedNode.Level
        /// from being read when nothing is selected and Rename is disabled.
        /// </summary>
        private void mnuTreeNode_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            mnuTreeView_Rename.Enabled = (treeView1.SelectedNode != null);
            mnuTreeView_Move.Enabled = (mnuTreeView_Rename.Enabled && (treeView1.SelectedNode.Level >= 1));
            mnuChangeNodeIcon.Enabled = mnuTreeView_Move.Enabled;
            mnuRecoverIcon.Enabled = mnuTreeView_Move.Enabled;
        }

        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The edit button is enabled only while the first tab is shown;
            // listView1_SelectedIndexChanged sets it again from the selected record.
            btnEdit.Enabled = (tabControl1.SelectedIndex == 0);
        }

        private void contextMenuStrip3_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // An empty grid disables the whole menu. Saving needs only rows, while copy, edit,
            // open, run-with and node sync need at least one selected cell.
            contextMenuStrip3.Enabled = dataGridView1.Rows.Count > 0;
            mnuDataGridCopy.Enabled = dataGridView1.SelectedCells.Count > 0;
            mnuDataGridSave.Enabled = contextMenuStrip3.Enabled;
            mnuGridEdit.Enabled = dataGridView1.SelectedCells.Count > 0;
            mnuGridOpen.Enabled = mnuGridEdit.Enabled;
            mnuGridRunWith.Enabled = mnuGridEdit.Enabled;
            mnuSyncNode.Enabled = mnuDataGridCopy.Enabled;
        }

        // ツリー
        private void treeView1_BeforeLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
        }

        /// <summary>
        /// Writes a node rename to the database and cancels the label change when the write fails
        /// or throws, so the tree and the database keep the same name.
        /// </summary>
        private void treeView1_AfterLabelEdit(object sender, NodeLabelEditEventArgs e)
        {
            try
            {
                // Label is null when the edit was cancelled or the text was left as it was, and
                // then nothing is written.
                if (e.Label == null) return;
                int result = -1;
                WaitCursor = true;
                // Level 0 nodes are categories and level 1 nodes are groups; a group rename also
                // passes the parent category, so the same group name under another category is
                // left alone. The node of the empty category keeps that value in its Tag.
                if (treeView1.SelectedNode.Level == 0)
                {
                    // StoredCategory gives the stored value, so renaming the 不明 node passes the
                    // empty category rather than its shown text.
                    result = Document.titles.UpdateCategory(StoredCategory(treeView1.SelectedNode), e.Label);
                }
                else if (treeView1.SelectedNode.Level == 1)
                {
                    result = Document.titles.UpdateAuthor(treeView1.SelectedNode.Text, e.Label, StoredCategory(treeView1.SelectedNode.Parent));
                }
                // Any nonzero result from the update calls is treated as failure, and the label
                // edit is cancelled, so the tree keeps the name that the database has.
                if (result != ErrorCode.SUCCESS)
                {
                    e.CancelEdit = true;
                    System.Windows.Forms.MessageBox.Show("変更中にエラーが見つかりました。", "エラー");
                }
                else
                {
                    // The renamed node's text is now its stored name.
                    treeView1.SelectedNode.Tag = null;
                }
            }
            catch (Exception ex)
            {
                // An exception also cancels the edit, so the node label goes back to its old text.
                e.CancelEdit = true;
                System.Windows.Forms.MessageBox.Show("例外を検出。" + ex.Message, "エラー");
            }
            finally
            {
                // Runs on every exit, including the early return for a null label, where the
                // cursor had not yet been changed.
                WaitCursor = false;
            }
        }

        // リストビュー
        private void listView1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Moves the tree to the node that the chosen list item belongs to, and then sets the
            // buttons from the new selection.
            try
            {
                if (treeView1.SelectedNode.Level == 0)
                {
                    // At category level the list shows groups, with the group name in the second
                    // column as ShowListViewCat adds it; an empty group is shown and matched as
                    // "(null)".
                    SelectTreeNode(treeView1.SelectedNode.Text, listView1.SelectedItems[0].SubItems[1].Text);
                }
                else
                {
                    // At group level the columns follow the record's fields, with the category in
                    // column 5 and the group in column 4. An empty category is matched by the 不明
                    // node's Tag, and an empty group becomes "(null)" in SelectTreeNode. In a
                    // layout built with only three columns SubItems[5] throws, and the empty catch
                    // leaves the tree as it is, as it also does when the change leaves nothing
                    // selected.
                    string category = listView1.SelectedItems[0].SubItems[5].Text;
                    string author = listView1.SelectedItems[0].SubItems[4].Text;
                    SelectTreeNode(category, author);
                }
            }
            catch (Exception)
            {
            }
            // The record commands need a selected item while a group node is selected, since only
            // then does the list hold records; the other buttons copy this state.
            btnRun.Enabled = (listView1.SelectedItems.Count > 0 && treeView1.SelectedNode != null && treeView1.SelectedNode.Level == 1);
            btnRunWith.Enabled = btnRun.Enabled;
            btnRunWith2.Enabled = btnRun.Enabled;
            btnUpdate1.Enabled = btnRun.Enabled;
            btnDelete1.Enabled = btnRun.Enabled;
            btnDup.Enabled = btnRun.Enabled;
            btnOpenPlace.Enabled = btnRun.Enabled;
            if (CurrentRecord != null && treeView1.SelectedNode != null)
            {
                // Editing is offered only for records of type 0 at group level, and never when the
                // record's path ends in .exe, in any letter case.
                btnEdit.Enabled = (CurrentRecord.type == 0 && treeView1.SelectedNode.Level == 1);
                string ext = System.IO.Path.GetExtension(CurrentRecord.path).ToLower();
                if(ext == ".exe")
                {
                    btnEdit.Enabled = false;
                }
            }
            else
            {
                // Without a current record or a selected node, the edit button follows the run
                // buttons.
                btnEdit.Enabled = btnRun.Enabled;
            }
            try
            {
                // The status bar shows the seventh column, which holds the record's info field.
                // With nothing selected or too few columns the index throws, and the label is left
                // as it was.
                statusLabel2.Text = listView1.SelectedItems[0].SubItems[6].Text;
            }
            catch (Exception)
            {
            }
        }

        private void listView1_MouseDown(object sender, MouseEventArgs e)
        {
            // While the copy utility form is shown, pressing the mouse on the list starts a copy
            // drag of the selected items' paths, which sit in the third column in both list
            // layouts.
            if (frmCopyUty.Visible)
            {
                if (listView1.SelectedItems.Count > 0 && treeView1.SelectedNode.Level > 0)
                {
                    StringBuilder sb = new StringBuilder();
                    foreach (ListViewItem lv in listView1.SelectedItems)
                    {
                        sb.Append(lv.SubItems[2].Text);
                        sb.Append('\t');
                    }
                    // Drops the tab after the last path; the count check above ensures there is at
                    // least one item. For two items "a" and "b" the dragged text is "a\tb".
                    sb.Remove(sb.Length - 1, 1);
                    DoDragDrop(sb.ToString(), DragDropEffects.Copy);
                }
            }
        }

        private void listView1_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                // A null SelectedNode makes Level throw, and that exception, or any from the open
                // handler that reaches here, shows the no-node-selected message.
                if (treeView1.SelectedNode.Level > 0 && listView1.SelectedItems.Count > 0)
                {
                    mnuListViewOpen_Click(sender, e);
                }
            }
            catch (Exception)
            {
                System.Windows.Forms.MessageBox.Show("ツリービューでノードが選択されていません。", "エラー");
            }

        }

        // データグリッド
        private void dataGridView1_DoubleClick(object sender, EventArgs e)
        {
            // Opens only when whole rows are selected, not just cells.
            if (dataGridView1.SelectedRows.Count > 0)
            {
                mnuGridOpen_Click(sender, e);
            }
        }

        // ボタン
        private void btnBackTreeNode_Click(object sender, EventArgs e)
        {
            try
            {
                // beforeNode is the node that was selected before the last SelectTreeNode(string,
                // string) call, and it is found again by its parent's text and its own text. A
                // category node has no parent, so the call throws and the empty catch ignores it.
                SelectTreeNode(beforeNode.Parent.Text, beforeNode.Text);
            }
            catch (Exception)
            {
            }
        }
        private void btnCollapse_Click(object sender, EventArgs e)
        {
            treeView1.CollapseAll();
        }

        private void statusLabel2_Click(object sender, EventArgs e)
        {
            // Only a status text that carries the click prompt reacts to a click: it clears the
            // status icon and opens the database dialog.
            if(statusLabel2.Text.IndexOf("ここをクリックして") >= 0)
            {
                statusLabel2.Image = null;
                mnuFileOpen_Click(sender, e);
            }            
        }
        private void ResizeMe()
        {
            // A stored size outside the range from 640 by 480 up to the primary screen's working
            // area is reset to the minimum, not to the nearest limit. With a working area 1920
            // pixels wide, a width of 500 and a width of 2500 both become 640. The reset values
            // are written back to the settings.
            if (Document.settings.FormWidth < 640 || Document.settings.FormWidth > Screen.PrimaryScreen.WorkingArea.Width)
            {
                Document.settings.FormWidth = 640;
            }
            if (Document.settings.FormHeight < 480 || Document.settings.FormHeight > Screen.PrimaryScreen.WorkingArea.Height)
            {
                Document.settings.FormHeight = 480;
            }
            this.Size = new Size(Document.settings.FormWidth, Document.settings.FormHeight);
        }

        /// <summary>
        /// Returns the file name without its extension. For "C:\music\song.mp3" the extension
        /// ".mp3" is found at index 4 of "song.mp3", giving "song"; a name without an extension
        /// comes back whole.
        /// </summary>
        public static string GetFileName(string path)
        {
            FileInfo fi = new FileInfo(path);
            if (fi.Extension == "")
            {
                return fi.Name;
            }
            // LastIndexOf finds the extension at the end, so a name such as "a.txt.txt" gives
            // "a.txt".
            int index = fi.Name.LastIndexOf(fi.Extension);
            string filename = fi.Name.Substring(0, index);
            return filename;
        }
        /// <summary>
        /// Reads and sets Cursor.Current, the application's current cursor, not this form's Cursor
        /// property; true shows the wait cursor and false the default one.
        /// </summary>
        public bool WaitCursor
        {
            get
            {
                if (System.Windows.Forms.Cursor.Current == Cursors.WaitCursor)
                {
                    return true;
                }
                else return false;
            }
            set
            {
                if (value)
                {
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                }
                else
                {
                    System.Windows.Forms.Cursor.Current = Cursors.Default;
                }
            }
        }
        /// <summary>
        /// Rebuilds the tree from the database, with one top node per category and one child per
        /// group. Returns true only when at least one category is not empty, so a database whose
        /// records all lack a category counts as having no contents for mnuFileOpen_Click.
        /// </summary>
        private bool ShowTreeView()
        {
            bool namedCategoryFound = false;
            this.btnRefresh.Enabled = true;
            // Clearing the nodes also drops the selection, which is why callers select a node
            // again after calling this.
            this.treeView1.Nodes.Clear();
            try
            {
                string[] cats = Document.titles.GetCategories();
                TreeNode tn, tn2;
                string[] authors;
                foreach (string category in cats)
                {
                    if (category == "")
                    {
                        // An empty category is shown as "不明" and keeps its stored value in the
                        // Tag, which the jobs that pass a node's category to the database read.
                        tn = this.treeView1.Nodes.Add("不明");
                        tn.Tag = "";
                    }
                    else
                    {
                        tn = this.treeView1.Nodes.Add(category);
                        namedCategoryFound = true;
                    }
                    // Category nodes use image 0.
                    tn.ImageIndex = 0;
                    authors = Document.titles.GetAuthors(category);
                    foreach (string author in authors)
                    {
                        if (author == "")
                        {
                            // An empty group is shown as "(null)"; ShowListViewAuthor and
                            // SelectTreeNode turn that text back into the empty value.
                            tn2 = tn.Nodes.Add("(null)");
                        }
                        else
                        {
                            tn2 = tn.Nodes.Add(author);
                        }
                        // Marks are keyed by the stored category and group joined with "/", so
                        // category "Music" with an empty group gives "Music/", and an empty
                        // category with group "x" gives "/x". Unmarked groups use image 1.
                        if (Document.nodeMarks.ContainsKey(category + "/" + author))
                        {
                            tn2.ImageIndex = Document.nodeMarks[category + "/" + author];
                        }
                        else
                        {
                            tn2.ImageIndex = 1;
                        }
                    }
                }
            }
            catch (Exception)
            {
            }
            // An exception from the database ends up in the empty catch, which keeps the nodes
            // built so far and returns whatever the flag had reached.
            return namedCategoryFound;
        }
        /// <summary>
        /// Fills the list from the selected node: its groups for a category and its records for a
        /// group. A null selection throws inside the try, and the catch resets the cursor.
        /// </summary>
        private void ShowListView()
        {
            try
            {
                WaitCursor = true;
                if (this.treeView1.SelectedNode.Level == 0)
                {
                    ShowListViewCat();
                }
                else if (this.treeView1.SelectedNode.Level == 1)
                {
                    ShowListViewAuthor();
                }
            }
            catch (Exception)
            {
                WaitCursor = false;
            }
        }
        /// <summary>
        /// Lists the selected category's group nodes, with an empty first column and the group name
        /// in the second, where listView1_SelectedIndexChanged reads it.
        /// </summary>
        private void ShowListViewCat()
        {
            this.listView1.Items.Clear();
            // The group image is added only when the image list is empty; ShowListViewAuthor
            // clears and refills that list.
            if (this.imageList2.Images.Count == 0)
            {
                this.imageList2.Images.Add(Tits.Properties.Resources.Authors);
            }
            ListViewItem lv;
            foreach (TreeNode authorNode in this.treeView1.SelectedNode.Nodes)
            {
                lv = new ListViewItem();
                lv.Text = "";
                lv.SubItems.Add(authorNode.Text);
                lv.ImageKey = "Authors";
                listView1.Items.Add(lv);
            }
        }
        // The category that a category node stands for in the database: the 不明 node keeps the
        // stored empty value in its Tag, every other node its text.
        private static string StoredCategory(TreeNode node)
        {
            return node.Tag as string ?? node.Text;
        }
        /// <summary>
        /// Loads the records of the selected group and adds one list item and one TitleRecord per
        /// row, in the same order, so records[i] belongs to list item i; CurrentRecord relies on
        /// this.
        /// </summary>
        private void ShowListViewAuthor()
        {
            string cat = StoredCategory(this.treeView1.SelectedNode.Parent);
            string authorname = this.treeView1.SelectedNode.Text;
            // Turns the "(null)" placeholder back into the stored empty group name before the
            // query.
            if (authorname == "(null)") authorname = "";
            DataTable dt = Document.titles.GetContents(cat, authorname);
            this.listView1.Items.Clear();
            this.imageList2.Images.Clear();
            // A new list replaces the old one, so records from the previous node are no longer
            // reachable by index.
            this.records = new List<TitleClass.TitleRecord>();
            WaitCursor = true;
            ListViewItem lv;
            int newType;
            string pic;
            System.Drawing.Image img;
            int imgnum;
            Icon ic;
            TitleClass.TitleRecord rec;
            foreach (DataRow dr in dt.Rows)
            {
                lv = new ListViewItem();
                // Details レイアウトの場合
                if (this.listView1.View == View.Details)
                {
                    // Row columns 0 to 9 hold the record number, caption, path, image, group,
                    // category, info, type, tag and timestamp, as the record built at the end of
                    // the loop reads them; the Details view shows all ten.
                    lv.Text = dr[0].ToString();
                    lv.SubItems.Add(dr[1].ToString());
                    lv.SubItems.Add(dr[2].ToString());
                    lv.SubItems.Add(dr[3].ToString());
                    lv.SubItems.Add(dr[4].ToString());
                    lv.SubItems.Add(dr[5].ToString());
                    lv.SubItems.Add(dr[6].ToString());
                    lv.SubItems.Add(dr[7].ToString());
                    lv.SubItems.Add(dr[8].ToString());
                    lv.SubItems.Add(dr[9].ToString());
                    newType = int.Parse(dr[7].ToString());
                    if (dr[3].ToString() == "" || this.listView1.View == View.Details)
                    {
                        // Folders, floppy disks and URLs get a fixed icon key, and other records
                        // are keyed by their path's extension.
                        switch (newType)
                        {
                            case (int)TitleClass.titleType.DIRECTORY:
                                lv.ImageKey = "FOLDER";
                                break;
                            case (int)TitleClass.titleType.FLOPPY_DISK:
                                lv.ImageKey = "FD";
                                break;
                            case (int)TitleClass.titleType.URL:
                                lv.ImageKey = "URL";
                                break;
                            default:
                                try 
                                {
                                    // The extension is lowered before comparing, so "clip.MP4"
                                    // gives ".mp4" and the "mpeg" key. If reading the extension
                                    // throws, the empty catch leaves the item without a key.
                                    string ext = System.IO.Path.GetExtension(dr[2].ToString()).ToLower();
                                    if(ext == ".jpg" || ext == ".jpeg" || ext == ".thm")
                                    {
                                        lv.ImageKey = "jpeg";
                                    }
                                    else if(ext == ".bmp" || ext == ".png" || ext == ".gif" || ext == ".tif" || ext == ".tiff" || ext == ".wmf")
                                    {
                                        lv.ImageKey = "bmp";
                                    }
                                    else if(ext == ".mpg" || ext == ".mpeg" || ext == ".wmv" || ext == ".mp4" || 
                                        ext == ".avi" || ext == ".mov" || ext == ".mp2" || ext == ".rm" || ext == ".ram"
                                        || ext == ".ogm" || ext == ".mkv" || ext == ".divx" || ext == ".rmvb" || ext == ".flv" || ext == ".3gp")
                                    {
                                        lv.ImageKey = "mpeg";
                                    }
                                    else if(ext == ".wav" || ext == ".au" || ext == ".mp3" || ext == ".wma" || ext == ".flac" || ext == ".ogg")
                                    {
                                        lv.ImageKey = "mp3";
                                    }
                                    else if(ext == ".exe" || ext == ".com" || ext == ".bat" || ext == ".cmd" || ext == ".vbs" || ext == ".js")
                                    {
                                        lv.ImageKey = "exe";
                                    }
                                    else
                                    {
                                        lv.ImageKey = "Default";
                                    }
                                }
                                catch (Exception)
                                {
                                }
                                break;
                        }
                    }
                }
                else
                {
                    // The list was cleared above, so the first row's copies of these four images
                    // sit at indices 0 to 3, which the fallback indices below use; each later row
                    // appends four more copies.
                    this.imageList2.Images.Add(Tits.Properties.Resources.Authors);
                    this.imageList2.Images.Add(Tits.Properties.Resources.FOLDER);
                    this.imageList2.Images.Add(Tits.Properties.Resources.FD);
                    this.imageList2.Images.Add(Tits.Properties.Resources.URL);
                    pic = dr[3].ToString();
                    img = null;
                    // The picture comes from the record's image column and is used only when that
                    // file exists.
                    if (pic != "" && File.Exists(pic))
                    {
                        // Read from a copy in memory, so the picture file is not kept locked.
                        img = System.Drawing.Image.FromStream(new MemoryStream(File.ReadAllBytes(pic)));
                    }
                    lv.Text = dr[1].ToString();
                    lv.SubItems.Add(dr[1].ToString());
                    lv.SubItems.Add(dr[2].ToString());

                    // Index 0 is the group image, used when no picture or icon is found.
                    imgnum = 0;
                    if (img != null)
                    {
                        this.imageList2.Images.Add(img);
                        imgnum = this.imageList2.Images.Count - 1;
                    }
                    else
                    {
                        try
                        {
                            // Without a picture, the icon that the system associates with the path
                            // is used. A path that cannot be read throws, and the record's type
                            // then picks one of the fixed images.
                            ic = Icon.ExtractAssociatedIcon(dr[2].ToString());
                            this.imageList2.Images.Add(ic);
                            imgnum = this.imageList2.Images.Count - 1;
                        }
                        catch (Exception)
                        {
                            switch ((int)dr[7])
                            {
                                case (int)TitleClass.titleType.DIRECTORY:
                                    imgnum = 1;
                                    break;
                                case (int)TitleClass.titleType.FLOPPY_DISK:
                                    imgnum = 2;
                                    break;
                                case (int)TitleClass.titleType.URL:
                                    imgnum = 3;
                                    break;
                                default:
                                    imgnum = 0;
                                    break;

                            }
                        }
                    }
                    lv.ImageIndex = imgnum;
                }

                listView1.Items.Add(lv);
                // The casts need non-null values of the right types. A null or differently typed
                // column throws here, after the item was added, and the exception ends the listing
                // in ShowListView's catch.
                rec = new TitleClass.TitleRecord();
                rec.n = (int)dr[0];
                rec.caption = (string)dr[1];
                rec.path = (string)dr[2];
                rec.image = (string)dr[3];
                rec.author = (string)dr[4];
                rec.category = (string)dr[5];
                rec.info = (string)dr[6];
                rec.type = (int)dr[7];
                rec.tag = (int)dr[8];
                rec.tstamp = (int)dr[9];
                this.records.Add(rec);
            }
            // Resets the cursor that this method and ShowListView set; the reset is skipped when a
            // row throws.
            WaitCursor = false;
        }
        // 指定されたアイテムを選択する
        private void SelectTreeNode(TitleClass.TitleRecord rec)
        {
            // Selects the group node of a record, matching the category by the node's text or its
            // Tag and the group by the node's text; unlike the other overload, it does not record
            // a back node. If no node matches, the selection stays as it is.
            TreeNode catNode = null;
            foreach (TreeNode node in treeView1.Nodes)
            {
                if (node.Text == rec.category || node.Tag as string == rec.category)
                {
                    catNode = node;
                    break;
                }
            }
            if (catNode != null)
            {
                foreach (TreeNode node2 in catNode.Nodes)
                {
                    if (node2.Text == rec.author)
                    {
                        this.treeView1.SelectedNode = node2;
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Selects the node for a category and group given by name and records the node selected
        /// before, which the back button returns to. The back node is recorded even when the
        /// category is not found.
        /// </summary>
        private void SelectTreeNode(string cat, string author)
        {
            TreeNode catNode = null;
            beforeNode = treeView1.SelectedNode;
            this.btnBackTreeNode.Enabled = (beforeNode != null);
            foreach (TreeNode node in treeView1.Nodes)
            {
                // The node of the empty category is found by its text or by its Tag.
                if (node.Text == cat || node.Tag as string == cat)
                {
                    catNode = node;
                    break;
                }
            }
            if (catNode == null)
            {
                System.Windows.Forms.MessageBox.Show("指定された分類が見つかりません。", "エラー");
                return;
            }
            // An empty group is matched by its "(null)" placeholder text, while a null group picks
            // the category's first group. For example, ("", "") finds the 不明 node through its Tag
            // and selects its "(null)" child.
            if (author == "")
            {
                author = "(null)";
            }
            if (author == null)
            {
                this.treeView1.SelectedNode = catNode.Nodes[0];
            }
            else
            {
                foreach (TreeNode node2 in catNode.Nodes)
                {
                    if (node2.Text == author)
                    {
                        this.treeView1.SelectedNode = node2;
                        break;
                    }
                }
            }
        }
        public void SetListViewIconSize(short size)
        {
            // Sets a square image size for the list's icons, so 48 gives 48 by 48.
            this.imageList2.ImageSize = new Size(size, size);
        }

        /// <summary>
        /// Packs today's date into one integer as the year, a two-digit month and a two-digit day:
        /// year × 10000 + month × 100 + day, so month 3, day 7 adds 307 to year × 10000.
        /// </summary>
        private int GetTimeStamp()
        {
            int ts;
            DateTime now = DateTime.Today;
            ts = now.Year * 10000 + System.DateTime.Today.Month * 100 + System.DateTime.Today.Day;
            return ts;
        }


        /// <summary>
        /// Returns true for a directory where at least half of the files are .jpg, in any letter
        /// case but not .jpeg. With 3 of 5 files the share is 0.6, giving true, while 1 of 4 gives
        /// 0.25 and false. A path that is not a directory or cannot be read gives false.
        /// </summary>
        private bool testDirectory(string path)
        {
            bool result = true;
            try
            {
                FileInfo fi = new FileInfo(path);
                FileAttributes attr = fi.Attributes;
                if ((attr & FileAttributes.Directory) != 0)
                {
                    string[] files = Directory.GetFiles(path);
                    int jpgcount = 0;
                    for (int i = 0; i < files.Length; i++)
                    {
                        FileInfo fi2 = new FileInfo(files[i]);
                        if ((fi2.Attributes & FileAttributes.Directory) == 0)
                        {
                            if (fi2.Extension.ToLower() == ".jpg")
                            {
                                jpgcount++;
                            }
                        }
                    }
                    // An empty directory gives 0/0, which is NaN. NaN < 0.5 is false, so the
                    // result stays true.
                    double p = (double)jpgcount / (double)files.Length;
                    if (p < 0.5)
                    {
                        result = false;
                    }
                }
                else
                {
                    result = false;
                }
            }
            catch (Exception)
            {
                result = false;
            }
            return result;
        }
        /// <summary>
        /// True only for a file, not a directory, whose extension is .jpg in any letter case; any
        /// error gives false.
        /// </summary>
        private bool testJpeg(string path)
        {
            bool ret = false;
            try
            {
                FileInfo fi = new FileInfo(path);
                FileAttributes attr = fi.Attributes;
                if ((attr & FileAttributes.Directory) != 0)
                {
                    ret = false;
                }
                else if (fi.Extension.ToLower() == ".jpg")
                {
                    return true;
                }
            }
            catch (Exception)
            {
            }
            return ret;
        }

        /// <summary>
        /// The record behind the first selected list item, taken from the records list that
        /// ShowListViewAuthor keeps in list order. The getter returns null when nothing is selected
        /// or the index has no record, and the setter throws when nothing is selected.
        /// </summary>
        public TitleClass.TitleRecord CurrentRecord
        {
            get
            {
                try
                {
                    int pos = listView1.SelectedIndices[0];
                    return records[pos];
                }
                catch (Exception)
                {
                    return null;
                }
            }
            set
            {
                int pos = listView1.SelectedIndices[0];
                records[pos] = value;
            }
        }

        /// <summary>
        /// Writes a Tits.ini beside the program with a single "DBPath=" line pointing to the
        /// database in the user data folder. An existing file is rewritten when it does not contain
        /// the current product version text. Any failure, such as no write access to the program
        /// folder, only shows a warning that linking with the other programs will not work.
        /// </summary>
        private void CreateTitsIni()
        {
            try
            {
                // アプリケーション直下にINIファイルを作成する（既存の場合は刷新）
                string iniPath = Application.StartupPath + @"\Tits.ini";
                string dbPath = Application.UserAppDataPath + @"\TITS2.mdb";
                if (File.Exists(iniPath))
                {
                    string s = File.ReadAllText(iniPath);
                    if (s.IndexOf(Application.ProductVersion) < 0)
                    {
                        string newContent = "DBPath=" + dbPath;
                        File.WriteAllText(iniPath, newContent);
                    }
                }
                else
                {
                    string newContent = "DBPath=" + dbPath;
                    File.WriteAllText(iniPath, newContent);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Tits.iniファイルの作成に失敗しました。GVVB、TitsHttpとの連携機能は使用できません。" + ex.Message,
                    "注意");
            }
        }

        /// <summary>
        /// With clear true, removes the quick launch buttons from startIndex on and adds them again
        /// from quickItems as held in memory. With clear false, reloads quickItems from the XML
        /// file and adds buttons without removing any.
        /// </summary>
        private void ShowQuickLaunch(bool clear)
        {
            int numCount, i;
            try
            {
                if (clear)
                {
                    // Each RemoveAt shifts the next button down to startIndex, so the same index
                    // is removed numCount times. With 12 items and startIndex 10, two buttons go.
                    numCount = toolStrip1.Items.Count - startIndex;
                    for (i = 0; i < numCount; i++)
                    {
                        toolStrip1.Items.RemoveAt(startIndex);
                    }
                }
                else
                {
                    quickItems.Clear();
                    System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(QuickLaunchItem[]));
                    // The reader is closed even if Deserialize throws. The outer empty catch also
                    // means that a bad file adds no button.
                    using (System.IO.StreamReader reader = File.OpenText(Application.UserAppDataPath + @"\" + Tits.Properties.Resources.QuickLaunch))
                    {
                        quickItems.AddRange((QuickLaunchItem[])serializer.Deserialize(reader));
                    }
                }

                foreach (QuickLaunchItem item in quickItems)
                {
                    ToolStripButton tsb = new ToolStripButton();
                    Icon ic;
                    try
                    {
                        ic = Icon.ExtractAssociatedIcon(item.Path);
                    }
                    catch (Exception)
                    {
                        // A program that is gone gets no button; the later ones still do.
                        continue;
                    }
                    tsb.Image = ic.ToBitmap();
                    tsb.ToolTipText = item.Name;
                    // The button's Name holds the program path, which the click handler starts.
                    tsb.Name = item.Path;
                    toolStrip1.Items.Add(tsb);
                    tsb.Click += (sender, e) => {
                        try
                        {
                            ToolStripButton button = (ToolStripButton)sender;
                            process1.StartInfo.FileName = button.Name;
                            process1.StartInfo.Arguments = "";
                            process1.StartInfo.Verb = "";
                            // The program starts through the shell in its own folder, with no
                            // arguments or verb left over from earlier uses of process1.
                            process1.StartInfo.WorkingDirectory = Path.GetDirectoryName(button.Name);
                            process1.StartInfo.UseShellExecute = true;
                            process1.Start();
                        }
                        catch (Exception ex)
                        {
                            System.Windows.Forms.MessageBox.Show("エラーを検出。" + ex.Message, "エラー");
                        }
                    };

                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes quickItems as an XML array to the file that ShowQuickLaunch reads; errors are
        /// ignored.
        /// </summary>
        private void SaveQuickLaunch()
        {
            try
            {
                System.Xml.Serialization.XmlSerializer serializer = new System.Xml.Serialization.XmlSerializer(typeof(QuickLaunchItem[]));
                System.IO.StreamWriter writer = System.IO.File.CreateText(Application.UserAppDataPath + @"\" + Tits.Properties.Resources.QuickLaunch);
                serializer.Serialize(writer, quickItems.ToArray());
                writer.Close();
            }
            catch (Exception)
            {
            }
        }
        // ここからはmenuhandler
        private void mnuFileOpen_Click(object sender, EventArgs e)
        {
            // Lets the user pick a database, starting from the stored path. A changed auto-connect
            // choice marks the settings as dirty.
            DialogOpen dlg = new DialogOpen();
            dlg.DbPath = Document.settings.DBPath;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                WaitCursor = true;
                if (Document.settings.AutoConnect != dlg.AutoConnect)
                {
                    Document.settings.AutoConnect = dlg.AutoConnect;
                    Document.settings.IsDirty = true;
                }
                try
                {
                    // The current connection is replaced only once the new one opens, so a failed
                    // open leaves the working one in place.
                    TitleClass titles = new TitleClass(dlg.DbPath, false);
                    if (!titles.Open())
                    {
                        MessageBox.Show(
                                    "データベースに接続できません。",
                                    "エラー");
                        return;
                    }
                    Document.titles = titles;
                    // A null command object counts as a failed connection even though Open
                    // returned true. Only on success is the new path stored and the tree shown.
                    if (Document.titles.CommandObject != null)
                    {
                        if (Document.settings.DBPath != dlg.DbPath)
                        {
                            Document.settings.IsDirty = true;
                            Document.settings.DBPath = dlg.DbPath;
                        }
                        // An empty tree shows a message on how to add contents; otherwise the list
                        // is filled for the current selection.
                        if (ShowTreeView() == false)
                        {
                            MessageBox.Show("コンテンツが登録されていません。「編集/挿入」メニューあるいは挿入ツールボタンでコンテンツを追加してください。", "情報",
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                        else
                        {
                            ShowListView();
                        }
                        statusLabel2.Text = Document.settings.DBPath + "に接続しました。";
                        // These commands stay disabled until a database is connected.
                        this.btnInsert1.Enabled = true;
                        this.btnQuery1.Enabled = true;
                        this.btnAddBatch.Enabled = true;
                        this.btnUpdateBatch.Enabled = true;
                        this.btnDuplicate.Enabled = true;
                        this.btnWeb.Enabled = true;
                        this.mnuWebStartPause.Enabled = true;
                        this.tabControl1.Enabled = true;
                        this.treeView1.Enabled = true;
                        this.btnCollapse.Enabled = true;
                    }
                    else
                    {
                        MessageBox.Show("データベースに接続できませんでした。",
                            "エラー", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("データベースに接続できませんでした。" + ex.Message,
                        "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
                finally
                {
                    WaitCursor = false;
                }

            }
        }

        private void mnuExport_Click(object sender, EventArgs e)
        {
            // Uses BackupClass either to import a table from a file, with optional overwrite, or
            // to export it with the dialog's criteria. A failure adds BackupClass's error message
            // to the result.
            DialogExport dlg = new DialogExport();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    BackupClass bk = new BackupClass();
                    if (dlg.Import)
                    {
                        WaitCursor = true;
                        if (bk.Restore(dlg.TableName, dlg.FileName, dlg.Overwrite))
                        {
                            MessageBox.Show("インポートに成功しました。", "結果");
                        }
                        else
                        {
                            MessageBox.Show("インポートに失敗しました。" + bk.ErrorMessage, "結果");
                        }
                        // The views are refreshed after every import, whether it succeeded or not.
                        mnuViewUpdate_Click(sender, e);
                    }
                    else
                    {
                        WaitCursor = true;
                        if (bk.Backup(dlg.TableName, dlg.FileName, dlg.ExportCriteria))
                        {
                            MessageBox.Show("エクスポートに成功しました。", "結果");
                        }
                        else
                        {
                            MessageBox.Show("エクスポートに失敗しました。" + bk.ErrorMessage, "結果");
                        }
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "結果");
                }
                finally
                {
                    WaitCursor = false;
                }
            }
        }

        private void mnuFileBakcup_Click(object sender, EventArgs e)
        {
            // Copies the whole database file in either direction, overwriting the target. A
            // restore replaces the file under Document.titles without reopening it, and the
            // message asks for a restart.
            DialogBackup dlg = new DialogBackup();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    if (dlg.Restore)
                    {
                        File.Copy(dlg.DBPath, Document.titles.DbPath, true);
                        MessageBox.Show("リストアが完了しました。データベースが変更されたので再起動が必要です。",
                            "結果");
                    }
                    else
                    {
                        File.Copy(Document.titles.DbPath, dlg.DBPath, true);
                        MessageBox.Show("バックアップが完了しました。", "結果");
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー");
                }
            }
        }


        private void mnuOpenLastPlaylist_Click(object sender, EventArgs e)
        {
            // Opens the playlist in the user data folder with the program that the shell
            // associates with .m3u files. Arguments and Verb are cleared because process1 is
            // shared with other commands.
            string path = Application.UserAppDataPath + @"\" + "Playlist.m3u";
            try
            {
                if (File.Exists(path))
                {
                    process1.StartInfo.FileName = path;
                    process1.StartInfo.UseShellExecute = true;
                    process1.StartInfo.Arguments = "";
                    process1.StartInfo.Verb = "";

                    process1.Start();
                }
                else
                {
                    MessageBox.Show("プレイリストは存在しません。", "エラー");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー");
            }
        }

        private void mnuSavePlaylist_Click(object sender, EventArgs e)
        {
            // Saves a copy of that playlist to a path chosen in the save dialog, and only when the
            // playlist exists.
            string path = Application.UserAppDataPath + @"\" + "Playlist.m3u";
            try
            {
                if (File.Exists(path))
                {
                    if (saveFileDialog1.ShowDialog() == DialogResult.OK)
                    {
                        // The dialog asks before an existing file is chosen, so Copy overwrites it.
                        File.Copy(path, saveFileDialog1.FileName, true);
                        MessageBox.Show("プレイリストを" + saveFileDialog1.FileName + "に保存しました。", "結果");
                    }
                }
                else
                {
                    MessageBox.Show("プレイリストは存在しません。", "エラー");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("例外を検出。" + ex.Message, "エラー");
            }
        }

        private void mnuFileExit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void mnuEditInsert_Click(object sender, EventArgs e)
        {
            // Adds the record from the insert dialog, then refreshes the list, rebuilds the tree
            // and selects the new record's group. The rebuild clears the selection, so it must
            // come before SelectTreeNode.
            DialogInsert dlg = new DialogInsert();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    if (Document.titles.Insert(dlg.Record) == ErrorCode.SUCCESS)
                    {
                        statusLabel2.Text = "新しいデータが追加されました。";
                        ShowListView();
                        ShowTreeView();
                        SelectTreeNode(dlg.Record);
                    }
                    else
                    {
                        MessageBox.Show("データの追加に失敗しました。", "結果",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        statusLabel2.Text = "データの追加に失敗しました。";
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }

        private void mnuInsertURL_Click(object sender, EventArgs e)
        {
            // Works like mnuEditInsert_Click, for a record from the URL dialog.
            DialogInsertURL dlg = new DialogInsertURL();
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    if (Document.titles.Insert(dlg.Record) == ErrorCode.SUCCESS)
                    {
                        statusLabel2.Text = "新しいデータが追加されました。";
                        ShowListView();
                        ShowTreeView();
                        SelectTreeNode(dlg.Record);
                    }
                    else
                    {
                        MessageBox.Show("データの追加に失敗しました。", "結果",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        statusLabel2.Text = "データの追加に失敗しました。";
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }

        }

        private void mnuEditUpdate_Click(object sender, EventArgs e)
        {
            // Needs a selected item and a loaded records list before the dialog opens.
            if (this.listView1.SelectedIndices.Count == 0 || this.records == null)
            {
                MessageBox.Show("更新すべき正しい項目が選択されていません。", "エラー");
                return;
            }
            TreeNode node = this.treeView1.SelectedNode;
            DialogUpdate dlg = new DialogUpdate();
            dlg.Record = CurrentRecord;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                if (Document.titles.Update(dlg.Record) == ErrorCode.SUCCESS)
                {
                    statusLabel2.Text = "更新に成功しました。";
                    // The edited record goes into records at the selected index before the list
                    // and tree are rebuilt from the database.
                    CurrentRecord = dlg.Record;
                    this.ShowListView();
                    this.ShowTreeView();
                    this.SelectTreeNode(dlg.Record);
                }
                else
                {
                    MessageBox.Show("更新に失敗しました。", "エラー");
                    statusLabel2.Text = "更新に失敗しました。";
                }
            }
        }
        private void mnuEditDup_Click(object sender, EventArgs e)
        {
            // The toolbar button stays enabled on the grid tab, where no list item may be selected.
            if (CurrentRecord == null) return;
            // The dialog starts with the current group name and supplies the target category and
            // group.
            DialogDuplicate dlg = new DialogDuplicate();
            dlg.Author = CurrentRecord.author;
            if (dlg.ShowDialog() == DialogResult.OK)
            {
                try
                {
                    // A copy of the current record, so that the edits below leave the cached record as it is.
                    TitleClass.TitleRecord rec = new TitleClass.TitleRecord { caption = CurrentRecord.caption, path = CurrentRecord.path, image = CurrentRecord.image, info = CurrentRecord.info, type = CurrentRecord.type, tag = CurrentRecord.tag };
                    rec.category = dlg.Category;
                    rec.author = dlg.Author;
                    // An empty group name is rejected before anything is written.
                    if (dlg.Author == "")
                    {
                        MessageBox.Show("グループ名が空欄です。グループ名を指定してください。", "エラー");
                        return;
                    }
                    // n is set to 0 on the copy before it is inserted as a new record.
                    rec.n = 0;
                    if (Document.titles.Insert(rec) == ErrorCode.SUCCESS)
                    {
                        statusLabel2.Text = "新しいデータが複製されました。";
                        ShowListView();
                        ShowTreeView();
                        SelectTreeNode(rec);
                    }
                    else
                    {
                        MessageBox.Show("データの複製に失敗しました。", "結果",
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        statusLabel2.Text = "データの追加に複製しました。";
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show("例外を検出。" + ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
    }
}
