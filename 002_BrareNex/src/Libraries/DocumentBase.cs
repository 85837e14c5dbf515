using System;
using BrareNex.Common.Extensions;
using System.Data;

namespace BrareNex.Libraries
{
    /// <summary>
    /// Base implementation of an IDCATS Document
    /// </summary>
    [Serializable()]
    public class DocumentBase : File, IIndexableObject<string>
    {
        /// <summary>
        /// Gets or sets the ID of the document
        /// </summary>
        public int DocumentID { get => (int)ID; set => ID = value; }

        /// <summary>
        /// Gets or sets the document name
        /// </summary>
        public string DocumentName { get; set; } = "";

        /// <summary>
        /// Gets or sets the document description
        /// </summary>
        public string Description { get; set; } = "";

        /// <summary>
        /// Gets or sets the document category 
        /// </summary>
        public Common.LookupValue Category { get; set; } = new Common.LookupValue();

        /// <summary>
        /// Gets or sets the ID of the document category (Category.ID)
        /// </summary>
        public short CategoryID { get => (short)Category.ID; set => Category.ID = value; }

        /// <summary>
        /// Gets or sets the identifier of the document type
        /// </summary>
        public short DocumentTypeID { get; set; } = 0;

        /// <summary>
        /// Gets or sets the document status
        /// </summary>
        public byte StatusID { get; set; } = 0;

        /// <summary>
        /// Load the file into the document from the seleceted filename
        /// </summary>
        [Obsolete("Use LoadFrom() instead.")]
        public void LoadFromFile(string Filename)
        {
            // This wrapper compresses the loaded content, whereas LoadFrom(string) defaults to
            // leaving it uncompressed.
            base.LoadFrom(Filename, true);
        }        

        /// <summary>
        /// Gets an indication that tells whether the content of the file was reloaded after the INitialize() call
        /// </summary>
        public bool HasContentChanged { get; set; } = false;

        public DocumentBase() { }

        /// <summary>
        /// Gets or sets the document properties based on a DataRow
        /// </summary>
        /// <param name="Row">Source DataRow object with fields that are optional. Non existent fields revert to default values</param>
        public DocumentBase(DataRow Row)
        {
            // Every column is optional, and a missing one keeps its default. A numeric column that
            // exists but holds DBNull makes Convert throw. The text columns turn DBNull into "".
            DataColumnCollection cols = Row.Table.Columns;
            if (cols.Contains("Filename")) Filename = Row["Filename"].ToString();
            if (cols.Contains("DocumentName")) DocumentName = Row["DocumentName"].ToString();
            if (cols.Contains("FileSize")) FileSize = Convert.ToInt32(Row["FileSize"]);
            // DocumentID writes through to File.ID.
            if (cols.Contains("DocumentID")) DocumentID = Convert.ToInt32(Row["DocumentID"]);
            if (cols.Contains("Description")) Description = Row["Description"].ToString();
            if (cols.Contains("StatusID")) StatusID = Convert.ToByte(Row["StatusID"]);
            // An empty name is passed for a missing column, so LookupValue can be built from the
            // ID column, the text column, or both.
            string CatID = "", Cat = "";
            if (cols.Contains("CategoryID")) CatID = "CategoryID";
            if (cols.Contains("Category")) Cat = "Category";
            if (!CatID.IsEmpty() || !Cat.IsEmpty())
                Category = new Common.LookupValue(Row, CatID, Cat); // Handle a situation where either column can exist
            
            string[] ContentColNames = {
                "Content" ,"Contents"
                ,"DocumentData"
                ,"FileData"
            };
            // The first content column that exists and is not null wins, in list order. Its bytes
            // must be a byte[]. They are loaded as already compressed, which sets CompressedSize
            // and leaves the FileSize read from the row alone.
            for(int x = 0; x < ContentColNames.Length; x++)
            {
                if (!cols.Contains(ContentColNames[x])) continue;
                if (Row[ContentColNames[x]].IsNull()) continue;
                LoadFrom((byte[])Row[ContentColNames[x]]);
                break;
            }
        }

        /// <summary>
        /// Gets a unique index for this object
        /// </summary>
        public string KeyForItem { get => DocumentID.ToString(); }

        /// <summary>
        /// Keeps the parent object for the document that was found to be a parent of this document...
        /// </summary>
        public RelatedLink Parent { get; set; } = null;

        /// <summary>
        /// For each integer property, -1 means not set.
        /// </summary>
        [Serializable()]
        public class RelatedLink
        {
            public int Source { get; set; } = -1;
            public int RelatedID { get; set; } = -1;
            public string RelatedFieldName { get; set; } = "";
            public int DocumentID { get; set; } = -1;
            public RelatedLink() { }
            public RelatedLink(string FieldName, int RelatedID, int Source = -1, int DocumentID = -1)
            {
                RelatedFieldName = FieldName;
                this.RelatedID = RelatedID;
                this.Source = Source;
                this.DocumentID = DocumentID;
            }
        }

    }

    /// <summary>
    /// Base implementaion of a document. A document is held in a zip compressed format
    /// </summary>
    [Serializable()]
    public class File 
    {
        #region Private declarations
        /// <summary>
        /// Only SetCompressed and LoadFrom change this. IsCompressed exposes it read-only.
        /// </summary>
        protected bool _IsCompressed = false;
        #endregion

        #region Public Accessors

        /// <summary>
        /// Gets the idnetification code of the file
        /// </summary>
        public long ID { get; set; } = -1;

        /// <summary>
        /// Gets or sets the name of the file
        /// </summary>
        public string Filename { get; set; } = "";

        /// <summary>
        /// Gets or sets the original size of the file before compression (if compressed)
        /// </summary>
        public int FileSize { get; set; } = 0;

        /// <summary>
        /// Gets or sets the size of the compressed content. Is zero if not compressed
        /// </summary>
        public int CompressedSize { get; set; } = 0;

        /// <summary>
        /// Gets an indication as to whether the document is compressed or not
        /// </summary>
        public bool IsCompressed {
            get => _IsCompressed;
        }

        private string _FileType = "";

        /// <summary>
        /// Gets a string representing the file type from the file extension. 
        /// Returns empty string is there is no extension information
        /// </summary>
        public string FileType { 
            // A type set by the caller (e.g. picked from a list) stands until it is set to "".
            set => _FileType = value;
            get {
                if (!_FileType.IsEmpty()) return _FileType;
                // The result keeps the leading dot: "report.pdf " gives ".pdf". A name ending in
                // "." has no extension and gives "".
                if (Filename.IsEmpty() || !System.IO.Path.HasExtension(Filename.Trim())) return ""; // No extension
                return System.IO.Path.GetExtension(Filename.Trim());
            }
        }

        /// <summary>
        /// Gets or sets array of bytes containing the contents of the associated item.
        /// <para>You can decompress the data by executing the SetCompressed(false) or you can use the GetContent() function to pull
        /// a decompressed copy ot the contents of the file</para>
        /// </summary>
        public byte[] Content {
            get;
            set;
        } = null;

        /// <summary>
        /// Gets an indication of whether data content has been loaded
        /// </summary>
        public bool HasContent {
            // An empty array counts as no content.
            get => Content != null && Content.Length > 0;
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Compresses or extracts the document contents from memory
        /// </summary>
        public void SetCompressed(bool value)
        {
            // Null content is left alone, and the compression flag and sizes do not change.
            if (Content == null) return;
            byte[] UpdatedContent = null;
            // Asking for the state the content is already in returns early, so Content and both
            // sizes stay as they are.
            if (value && !IsCompressed)
            {
                UpdatedContent = Common.Compressor.Compress(Content, Common.Compressor.RecommendedLevel(Filename));
                // The original length is read before Content is replaced by the compressed bytes.
                FileSize = Content.Length;
                CompressedSize = UpdatedContent.Length;
                _IsCompressed = true;
            }
            else if (!value && IsCompressed)
            {
                UpdatedContent = Common.Compressor.Extract<byte[]>(Content);
                FileSize = UpdatedContent.Length;
                CompressedSize = Content.Length;
                _IsCompressed = false;
            }
            else
                return;
            Content = UpdatedContent;
        }
       
        /// <summary>
        /// Returns the contents of the file. The file is not automatically decompressed. You need to call SetCompression(false) if you want the 
        /// file not compressed in memoery
        /// </summary>
        public virtual byte[] GetContent()
        {
            if (Content == null) return null;
            // Compressed content is extracted into a new array on every call. Uncompressed content
            // returns the same array as Content, so changes made by the caller show up in the
            // object.
            if (IsCompressed)
                return Common.Compressor.Extract<byte[]>(Content);
            else
                return Content;
        }

        /// <summary>
        /// Loads the provided binary data into the file object's contents based on the current setting of compression.
        /// </summary>
        /// <param name="Data">Binary representation of the document</param>
        /// <param name="IsCompressed">True to indicate the data is already compressed (sets the IsCompressed property) or false otherwise</param>
        /// <param name="NewCompressionState">
        /// <para>Optional indication as to whether the file is loaded in a compressed format or not.</para>
        /// <para>This value overrides the <paramref name="IsCompressed"/> setting for the object.</para>
        /// <para>A value of <code>null</code> uses the <paramref name="IsCompressed"/> value, otherwise assumes that the resulting <paramref name="NewCompressionState"/> will be
        /// decomressed if <paramref name="IsCompressed"/> then sets IsCompressed as indicated</para>
        /// </param>
        public virtual void LoadFrom(byte[] Data, bool IsCompressed = true, bool? NewCompressionState = null)
        {
            // The array is stored by reference, not copied. Here IsCompressed is the parameter,
            // which hides the property. Null Data throws on Length.
            Content = Data;
            _IsCompressed = IsCompressed;
            // Only one of the two sizes is updated, and the other keeps its previous value.
            if (IsCompressed)
                CompressedSize = Content.Length;
            else
                FileSize = Content.Length;
            // Conversions go through SetCompressed, which recomputes both sizes. For example, 400
            // compressed bytes loaded with NewCompressionState false end with CompressedSize 400
            // and FileSize set to the extracted length.
            if (NewCompressionState != null)
            {
                // Enforce the Compression state
                if (IsCompressed && !NewCompressionState.Value)
                    SetCompressed(false);
                else if (!IsCompressed && NewCompressionState.Value)
                    SetCompressed(true);
            }
        }

        /// <summary>
        /// Loads the file into the document object's contents based on the selected filename.
        /// </summary>
        /// <param name="Filename">Full path and file name of the source file</param>
        /// <param name="CompressContent">Indicates whether the file is to be compressed or not. Default is <code>false</code></param>
        public virtual void LoadFrom(string Filename, bool CompressContent = false)
        {
            try
            {                
                // The file is read before any property changes, so a failed read leaves the object
                // untouched.
                Content = System.IO.File.ReadAllBytes(Filename);
                // Only the name part is kept, and the directory is dropped.
                this.Filename = System.IO.Path.GetFileName(Filename);
                if (this.Filename.IsEmpty()) this.Filename = System.IO.Path.GetFileNameWithoutExtension(Filename);
                FileSize = Content.Length;
                _IsCompressed = false;
                if (CompressContent)
                    SetCompressed(true);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Makes a copy of the file object in the destination and maintains whether the file is compressed or not based on current setting
        /// </summary>
        /// <param name="Src">Source file object</param>
        /// <param name="CopyName">Copies the name of the source file to the destination object. Default <code>false</code> doesn't connect object names</param>
        /// <param name="CopyID">Copies the source ID to the destination ID field</param>
        /// <param name="NewCompressionState">
        /// <para>Optional indication as to whether the file is loaded in a compressed format or not.</para>
        /// <para>This value overrides the <see cref="_IsCompressed"/> setting for the target object. 
        /// The source object determines its own state by always setting the <see cref="IsCompressed"/> property.<br/>If the source object IsCompressed is set,
        /// the target fills that memory area and tries to change it to the desired state;
        /// otherwise, it fills that memory area and compresses it if value differs from <see cref="_IsCompressed"/></para>
        /// <para>A value of <code>null</code> keeps the source's compression state</para>
        /// </param>
        public virtual void LoadFrom(File Src, bool CopyName = false, bool CopyID = false, bool? NewCompressionState = null)
        {
            // Content is shared with Src, not copied.
            LoadFrom(Src.Content, Src.IsCompressed,NewCompressionState);
            // The source's size replaces the value set by LoadFrom. LoadFrom only sets FileSize
            // when the input is uncompressed.
            if (Src.FileSize != 0) FileSize = Src.FileSize;
            if (CopyName) Filename = Src.Filename;
            if (CopyID) ID = Src.ID;
        }


        /// <summary>
        /// Saves the content of a file to disk. The file contents are saved decompressed.
        /// </summary>
        public virtual void SaveTo(string Filename)
        {
            try
            {
                // An empty array is written as an empty file. Compressed content is written in
                // extracted form.
                if (Content == null)
                    throw new NullReferenceException("File contents not loaded into memory");
                else
                {
                    System.IO.File.WriteAllBytes(Filename, this.GetContent());
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }


        /// <summary>
        /// Saves then launches the currently loaded file using the default associated application
        /// </summary>
        public virtual void Preview()
        {
            try
            {
                // GetTempFileName also creates an empty .tmp file at the returned path.
                string TmpPath = System.IO.Path.GetTempFileName(); // Prepare a temporary filename to write to. 
                string Extension = FileType.StartsWithAdd(".");
                int x = TmpPath.LastIndexOf("\\");
                // The result is the temp directory, then the document name, then "_", then the
                // temp name with ".tmp" swapped for the extension. Example: "C:\Temp\tmp1A2.tmp"
                // with "report.pdf" gives "C:\Temp\report.pdf_tmp1A2.pdf".
                TmpPath = TmpPath.Substring(0, x + 1)+ // Directory
                    System.IO.Path.GetFileName(Filename) + "_" +
                    TmpPath.Substring(x + 1).Replace(".tmp", Extension); // Original file
                this.SaveTo(TmpPath);
                // Starting a file path opens it with the application associated with its
                // extension.
                System.Diagnostics.Process.Start(TmpPath);
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        #endregion

        #region Overhead methods

        public File() { }

        /// <summary>
        /// This constructor compresses by default, unlike LoadFrom(string), which defaults to no
        /// compression.
        /// </summary>
        public File(string SourceFileName, bool CompressContent = true)
        {
            LoadFrom(SourceFileName, CompressContent);
        }

        public File(string Filename, byte[] Content, int? Size = null, bool IsCompressed = true, bool? NewCompressionState = null)
        {
            // For uncompressed content LoadFrom then sets FileSize to the array length, so Size
            // only sticks when IsCompressed is true.
            if (Size != null) FileSize = Size.Value;
            else if (!IsCompressed && Content != null) FileSize = Content.Length;
            LoadFrom(Content, IsCompressed, NewCompressionState);
            // The name is set after loading, and any directory part is dropped.
            this.Filename = System.IO.Path.GetFileName(Filename);
        }

        public File(System.IO.Stream strm, string Filename, int? Size = null, bool IsCompressed = true, bool? NewCompressionState = null)
        {
            if (Size != null) FileSize = Size.Value;
            else if (!IsCompressed && strm != null) FileSize = (int)strm.Length;
            // The whole stream is read from its start, whatever its position was. The stream is
            // not closed, so the caller still owns it.
            byte[] Content = new byte[strm.Length];
            strm.Seek(0, System.IO.SeekOrigin.Begin);
            strm.Read(Content, 0, (int)strm.Length);
            LoadFrom(Content, IsCompressed, NewCompressionState);
            this.Filename = System.IO.Path.GetFileName(Filename);
        }

        public override string ToString() => Filename;

        #endregion


        #region Clipboard methods
        /// <summary>
        /// Loads a file from the clipboard if it's available, otherwise returns <paramref name="OnNone"/>. If file list is available, first item is returned only.
        /// </summary>
        /// <param name="CompressContent">Optional indication as to whether the file's content is compressed if available</param>
        public static File FileFromClipboard(File OnNone = null, bool CompressContent = true)
        {
            // A limit of 1 caps how many files are read from a file drop list. The other clipboard
            // formats yield at most one file anyway.
            var tmp = FilesFromClipboard(1, CompressContent);
            if (tmp.Count > 0) return tmp[0];
            return OnNone;
        }

        /// <summary>
        /// Loads the files from the clipboard if they are available, otherwise returns an empty list.
        /// </summary>
        /// <param name="NrOfFiles">Optional maximum number of files to load from a file list; zero loads all</param>
        /// <param name="CompressContent">Optional indication as to whether the file's content is compressed if available</param>
        public static System.Collections.Generic.List<File> FilesFromClipboard(int NrOfFiles = 0, bool CompressContent = true)
        {
            var x = new System.Collections.Generic.List<File>();
            // Obtain an interface from the clipboard
            if (System.Windows.Forms.Clipboard.ContainsFileDropList())
            {
                // Open the file on disk
                System.Collections.Specialized.StringCollection txt = System.Windows.Forms.Clipboard.GetFileDropList();
                // Zero, or a limit above the number of files, loads every file in the list.
                if (NrOfFiles == 0 || NrOfFiles > txt.Count)
                    NrOfFiles = txt.Count;
                for (int y = 0; y < NrOfFiles; y++)
                {                    
                    // Each file is read from disk at this point. One unreadable file throws and no
                    // list is returned.
                    x.Add(new File(txt[y], CompressContent));
                }
            }
            else if (System.Windows.Forms.Clipboard.ContainsData("FileGroupDescriptor"))
            {
                // data needs to be streamed
                // see http://www.codeproject.com/KB/cs/cfiledrop.aspx for details on the byte confugration of the structure which we have hard-coded here
                System.IO.Stream strm = (System.IO.Stream)System.Windows.Forms.Clipboard.GetData("FileGroupDescriptor");

                byte[] bcol = new byte[strm.Length];
                System.Text.StringBuilder sr = new System.Text.StringBuilder();
                strm.Read(bcol, 0, (int)strm.Length);
                strm.Close();
                // Bytes before index 76 are skipped. Non-zero bytes are taken as characters, and
                // the scan stops at the first zero after at least one character.
                for (int i = 76; i < bcol.Length; i++)
                {
                    if (bcol[i] != 0)
                        sr.Append(Convert.ToChar(bcol[i]));
                    else if (sr.Length > 0)
                        break;
                }
                // Without a name, FileContents is not read and the list stays empty. Only one file
                // is ever taken from this format.
                if (sr.Length > 0)
                {
                    strm = (System.IO.Stream)System.Windows.Forms.Clipboard.GetData("FileContents");
                    byte[] bcon = new byte[strm.Length];
                    strm.Read(bcon, 0, (int)strm.Length);
                    strm.Close();
                    // The content arrives uncompressed with its length as Size. CompressContent
                    // decides the final state.
                    x.Add(new File(sr.ToString(), bcon,bcon.Length,false, CompressContent));
                }
            }
            else if (System.Windows.Forms.Clipboard.ContainsImage())
            {
                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                // The image is re-encoded as JPEG, which drops any transparency, and the name is
                // always "Pasted Image.jpg".
                System.Windows.Forms.Clipboard.GetImage().Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg); // Default it to Jpeg format...
                ms.Seek(0, System.IO.SeekOrigin.Begin);
                x.Add(new File("Pasted Image.jpg", ms.ToArray(), null, false, CompressContent));
            }
            return x;
        }
        #endregion
    }
}
