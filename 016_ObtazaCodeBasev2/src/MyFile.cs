/*
 * Builds a one-time snapshot of a file: path parts, size, timestamps, attributes and the shell's
 * type name. The constructor fills the path fields first and loads a FileInfo only if the file
 * exists. Its finally block then works out the attribute text, size display and type name from
 * whatever was loaded. When the file is missing and creation is allowed, the object stays empty:
 * size zero, empty attribute and type text, and MinValue dates.
 */
using System;
using System.IO;

namespace Obtaza.CodeBase.v2
{
    public class MyFile
    {
        /// <summary>
        /// Each constant holds the matching property's name as a string, so code can refer to
        /// members by name without literal text.
        /// </summary>
        public const string FIELD_FilePath = nameof(FilePath);
        public const string FIELD_FileName = nameof(FileName);
        public const string FIELD_FileLocation = nameof(FileLocation);
        public const string FIELD_Size = nameof(Size);
        public const string FIELD_SizeKB = nameof(SizeKB);
        public const string FIELD_SizeMB = nameof(SizeMB);
        public const string FIELD_SizeGB = nameof(SizeGB);
        public const string FIELD_SizeDisplay = nameof(SizeDisplay);
        public const string FIELD_DateCreated = nameof(DateCreated);
        public const string FIELD_DateModified = nameof(DateModified);
        public const string FIELD_Attributes = nameof(Attributes);
        public const string FIELD_FileInfo = nameof(FileInfo);

        private string _fileType;
        private string _filePath;
        private string _fileName;
        private string _fileLocation;
        private long _size;
        private string _sizeDisplay;
        private string _attributes;
        private FileInfo _fileInfo;

        public string FileType { get { return _fileType; } }
        public string FilePath { get { return _filePath; } }
        public string FileName { get { return _fileName; } }
        public string FileLocation { get { return _fileLocation; } }
        public long Size { get { return _size; } }
        /// <summary>
        /// _size / 1024 is integer division on the long before the conversion, so KB is truncated,
        /// while MB and GB divide as decimals; for example 1536 bytes gives SizeKB 1 and SizeMB
        /// 0.0009765625.
        /// </summary>
        public decimal SizeKB { get { return (_size / 1024); } }
        public decimal SizeMB { get { return (SizeKB / 1024); } }
        public decimal SizeGB { get { return (SizeMB / 1024); ; } }
        public string SizeDisplay { get { return _sizeDisplay; } }

        /// <summary>
        /// Dates fall back to DateTime.MinValue when no FileInfo was loaded, that is, when the file
        /// didn't exist at construction.
        /// </summary>
        public DateTime DateCreated { get { return (_fileInfo == null ? DateTime.MinValue : _fileInfo.CreationTime); } }
        public string DateCreatedDisplay { get { return (DateCreated.ToString(@"dd/MM/yyyy @ HH:mm:ss")); } }
        public DateTime DateModified { get { return (_fileInfo == null ? DateTime.MinValue : _fileInfo.LastWriteTime); } }
        public string DateModifiedDisplay { get { return (DateModified.ToString(@"dd/MM/yyyy @ HH:mm:ss")); } }

        public string Attributes { get { return _attributes; } }
        public FileInfo FileInfo { get { return _fileInfo; } }

        /// <summary>
        /// create defaults to false, so a missing file throws.
        /// </summary>
        public MyFile(string filePath) 
            : this(filePath, false) 
        { 
        }

        public MyFile(string filePath, bool create)
        {
            try
            {
                this._filePath = filePath;
                this._fileName = Path.GetFileName(this._filePath);
                this._fileLocation = Path.GetDirectoryName(this._filePath);

                // With create set to true, a missing file leaves _fileInfo null, and the finally
                // block still runs and fills the derived fields with empty or zero-based values.
                if (!File.Exists(filePath))
                {
                    if (!create) throw new AvFileNotFoundException(filePath);
                    return;
                }

                this._fileInfo = new FileInfo(filePath);
                this._size = this._fileInfo.Length;
            }
            catch (Exception)
            {
                // throw; rethrows the original exception unchanged, and the finally block runs
                // before it leaves the constructor.
                throw;
            }
            finally
            {
                // These calls must follow the FileInfo step because each one reads _fileInfo or
                // _size; after the early return or a throw they see null and 0.
                this._attributes = BuildAttributesString();
                this._sizeDisplay = BuildSizeToDisplay();
                this._fileType = BuildFileType();
            }
        }

        #region Private

        /// <summary>
        /// Picks the largest unit that is at least 1: 3,221,225,472 bytes gives SizeGB 3, shown as
        /// "3.00 GB", while 500 bytes falls through to "500 Bytes". N2 and N0 formatting follow the
        /// current culture.
        /// </summary>
        private string BuildSizeToDisplay()
        {
            if (SizeGB >= 1) return string.Format("{0} GB", SizeGB.ToString(@"N2"));
            if (SizeMB >= 1) return string.Format("{0} MB", SizeMB.ToString(@"N2"));
            if (SizeKB >= 1) return string.Format("{0} KB", SizeKB.ToString(@"N2"));
            return string.Format("{0} Bytes", Size.ToString(@"N0"));
        }

        private string BuildAttributesString()
        {
            if (this._fileInfo == null) return string.Empty;
            return this._fileInfo.Attributes.ToString();
        }

        /// <summary>
        /// The type name comes from the shell only for files that existed at construction.
        /// </summary>
        private string BuildFileType()
        {
            if (this._fileInfo == null) return string.Empty;
            return Obtaza.CodeBase.v2.NativeAPI.GetFileTypeDescription(this._filePath);
        }
        #endregion
    }
}        
