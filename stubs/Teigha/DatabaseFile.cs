// Stand-in for the CAD SDK (Teigha.DatabaseServices: Database, host services, layouts), written from the project's callers.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Teigha.Geometry;
using Teigha.Runtime;

namespace Teigha.DatabaseServices
{
    /// <summary>
    /// Imitates the SDK's database as an in-memory list of objects. The constructor builds the
    /// default tables, dictionaries, spaces and layouts. AddObject gives each new object a handle
    /// and an owner, and clears the cached extents. Saving and reading pass the whole database to
    /// DxfFile. Host services look for a file as given or beside the database's file, and the
    /// layout manager reads the working database.
    /// </summary>
    public class Database : DisposableWrapper
    {
        private long _nextHandle = 1;
        internal readonly List<DBObject> Objects = new List<DBObject>();
        internal BlockTable Blocks; internal LayerTable Layers; internal TextStyleTable Styles; internal LinetypeTable Linetypes; internal ViewportTable Viewports;
        internal DBDictionary NamedObjects, LayoutDict, MaterialDict;
        internal BlockTableRecord Model, Paper;
        internal ViewportTableRecord ActiveViewport;
        private Extents3d? _extents;

        /// <summary>Every database starts with the tables, layer 0, style Standard, linetype Continuous, the model and paper spaces and their layouts.</summary>
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            NamedObjects = new DBDictionary(); AddObject(NamedObjects, ObjectId.Null);
            Blocks = AddTable(new BlockTable()); Layers = AddTable(new LayerTable()); Styles = AddTable(new TextStyleTable());
            Linetypes = AddTable(new LinetypeTable()); Viewports = AddTable(new ViewportTable());
            LayoutDict = new DBDictionary(); NamedObjects.SetAt("ACAD_LAYOUT", LayoutDict);
            MaterialDict = new DBDictionary(); NamedObjects.SetAt("ACAD_MATERIAL", MaterialDict);
            foreach (var n in new[] { "ByBlock", "ByLayer", "Continuous" }) Linetypes.Add(new LinetypeTableRecord { Name = n });
            Layers.Add(new LayerTableRecord { Name = "0", LinetypeObjectId = Linetypes["Continuous"] });
            Styles.Add(new TextStyleTableRecord { Name = "Standard" });
            ActiveViewport = new ViewportTableRecord { Name = "*Active" }; Viewports.Add(ActiveViewport);
            Model = new BlockTableRecord { Name = BlockTableRecord.ModelSpace }; Blocks.Add(Model);
            Paper = new BlockTableRecord { Name = BlockTableRecord.PaperSpace }; Blocks.Add(Paper);
            var ml = new Layout { LayoutName = "Model", ModelType = true, BlockTableRecordId = Model.ObjectId, CurrentViewportId = ActiveViewport.ObjectId };
            Model.LayoutId = LayoutDict.SetAt("Model", ml);
            var pl = new Layout { LayoutName = "Layout1", TabOrder = 1, BlockTableRecordId = Paper.ObjectId };
            Paper.LayoutId = LayoutDict.SetAt("Layout1", pl);
        }

        private T AddTable<T>(T table) where T : SymbolTable { AddObject(table, ObjectId.Null); return table; }

        internal ObjectId AddObject(DBObject obj, ObjectId owner)
        {
            if (obj._db == this) return obj.ObjectId;
            obj._db = this; obj._ownerId = owner; obj.Handle = _nextHandle++;
            Objects.Add(obj); _extents = null;
            return obj.ObjectId;
        }

        protected override void Dispose(bool disposing)
        {
            if (HostApplicationServices.WorkingDatabase == this) HostApplicationServices.WorkingDatabase = null;
        }

        public string Filename { get; private set; } = "";
        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId => Blocks.ObjectId;
        public ObjectId LayerTableId => Layers.ObjectId;
        public ObjectId TextStyleTableId => Styles.ObjectId;
        public ObjectId LinetypeTableId => Linetypes.ObjectId;
        public ObjectId LayoutDictionaryId => LayoutDict.ObjectId;
        public ObjectId MaterialDictionaryId => MaterialDict.ObjectId;
        public ObjectId NamedObjectsDictionaryId => NamedObjects.ObjectId;
        /// <summary>
        /// This always gives model space in this stub, whatever TileMode holds. The real Database
        /// gives the paper space block when TileMode is off.
        /// </summary>
        public ObjectId CurrentSpaceId => Model.ObjectId;
        public ObjectId CurrentViewportTableRecordId => ActiveViewport.ObjectId;
        public ObjectId Clayer { get; set; }
        public bool TileMode { get; set; } = true;
        public bool LineWeightDisplay { get; set; }
        public Point3d Extmin { get { UpdateExtIfNeeded(); return _extents?.MinPoint ?? new Point3d(1e20, 1e20, 1e20); } set { var e = _extents ?? new Extents3d(value, value); _extents = new Extents3d(value, e.MaxPoint); } }
        public Point3d Extmax { get { UpdateExtIfNeeded(); return _extents?.MaxPoint ?? new Point3d(-1e20, -1e20, -1e20); } set { var e = _extents ?? new Extents3d(value, value); _extents = new Extents3d(e.MinPoint, value); } }
        private void UpdateExtIfNeeded() { if (_extents == null) _extents = Model.Bounds; }
        /// <summary>Recomputes the drawing extents from the model space entities.</summary>
        public void UpdateExt(bool bestFit) { _extents = Model.Bounds; }

        internal LayerTableRecord LayerByName(string name) => Layers.Find(name ?? "0") as LayerTableRecord;

        public void SaveAs(string fileName, SaveType saveType, DwgVersion version, bool saveThumbnail, int preview) => SaveAs(fileName, version);
        public void SaveAs(string fileName, DwgVersion version) => SaveAs(fileName, version, SaveType.Dxf);
        /// <summary>DWG is not written by this stand-in: every save writes ASCII DXF, also for a .dwg name.</summary>
        public void SaveAs(string fileName, DwgVersion version, SaveType saveType)
        {
            using (var w = new StreamWriter(fileName, false, new System.Text.UTF8Encoding(false))) DxfFile.Write(this, w, version);
            Filename = fileName;
        }

        /// <summary>
        /// Every overload reads ASCII DXF through DxfIn and ignores the open mode, sharing, code
        /// page conversion and password. The real ReadDwgFile reads a DWG file.
        /// </summary>
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password) => DxfIn(fileName, "");
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password, bool partialLoad) => DxfIn(fileName, "");
        public void ReadDwgFile(string fileName, FileShare share, bool allowCPConversion, string password) => DxfIn(fileName, "");
        /// <summary>Reads an ASCII DXF file into this database.</summary>
        public void DxfIn(string fileName, string logFilename)
        {
            if (!File.Exists(fileName)) throw new Runtime.Exception(ErrorStatus.FileNotFound, fileName);
            using (var r = new StreamReader(fileName, true)) DxfFile.Read(this, r);
            Filename = fileName; _extents = null;
        }
    }

    public abstract class HostApplicationServices : RXObject
    {
        private static HostApplicationServices _current;
        public static HostApplicationServices Current { get => _current; set => _current = value; }
        public static Database WorkingDatabase { get; set; }
        public virtual string FindFile(string fileName, Database database, FindFileHint hint) => FindFileEx(fileName, database, hint);
        /// <summary>Looks for the file as given, then beside the database's file.</summary>
        public string FindFileEx(string fileName, Database database, FindFileHint hint)
        {
            if (string.IsNullOrEmpty(fileName)) return "";
            if (File.Exists(fileName)) return Path.GetFullPath(fileName);
            var dir = database != null && database.Filename.Length > 0 ? Path.GetDirectoryName(database.Filename) : null;
            if (dir != null) { var p = Path.Combine(dir, Path.GetFileName(fileName)); if (File.Exists(p)) return p; }
            return "";
        }
        public virtual bool GetPassword(string fileName, PasswordOptions options, out string password) { password = null; return false; }
        public virtual string FontMapFileName => "";
        public virtual ProgressMeter NewProgressMeter() => null;
        public virtual string Product => "";
        public virtual string CompanyName => "";
    }

    public delegate void LayoutEventHandler(object sender, LayoutEventArgs e);
    public class LayoutEventArgs : EventArgs
    {
        public string Name { get; }
        public ObjectId LayoutId { get; }
        public LayoutEventArgs(string name, ObjectId layoutId) { Name = name; LayoutId = layoutId; }
    }

    /// <summary>The layouts of the working database; the current layout is the model layout.</summary>
    public class LayoutManager
    {
        private readonly Database _db;
        private LayoutManager(Database db) { _db = db; }
        public static LayoutManager Current => new LayoutManager(HostApplicationServices.WorkingDatabase);
        public event LayoutEventHandler LayoutSwitched;
        public ObjectId GetLayoutId(string name) => _db.LayoutDict.Contains(name) ? _db.LayoutDict.GetAt(name) : ObjectId.Null;
        internal void OnSwitched(string name) => LayoutSwitched?.Invoke(this, new LayoutEventArgs(name, GetLayoutId(name)));
    }

    public class StreamBuf : RXObject
    {
        internal Stream Stream;
        protected override void Dispose(bool disposing) { Stream?.Dispose(); }
    }

    public class FileStreamBuf : StreamBuf
    {
        public FileStreamBuf(string path) { Stream = File.OpenRead(path); }
        public FileStreamBuf(string path, bool read) { Stream = read ? File.OpenRead(path) : File.Create(path); }
    }
}
