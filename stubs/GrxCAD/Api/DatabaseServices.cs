// Stand-in for the GrxCAD CAD host's API (GrxCAD.DatabaseServices): an in-memory drawing whose
// objects (block table with model space, layer table, layout dictionary with layouts and their
// viewports, entities) are reached by ObjectId through a transaction.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using GrxCAD.Geometry;

namespace GrxCAD.DatabaseServices
{
    public enum OpenMode { ForRead, ForWrite }

    public struct ObjectId
    {
        internal ObjectId(int index) { Index = index; }
        internal int Index { get; }
    }

    public class Database
    {
        readonly List<DBObject> objects = new List<DBObject>();

        /// <summary>The system variables, with the values that a new drawing has.</summary>
        internal readonly Dictionary<string, object> Variables = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase)
        {
            ["CLAYER"] = "0",
            ["OSNAPCOORD"] = (short)2,
            ["PLINETYPE"] = (short)2,
            ["BLIPMODE"] = (short)0,
            ["OSMODE"] = (short)4133,
        };

        internal Database()
        {
            TransactionManager = new TransactionManager(this);
            BlockTableId = Add(new BlockTable());
            LayerTableId = Add(new LayerTable());
            LayoutDictionaryId = Add(new DBDictionary());
            AddBlock(BlockTableRecord.ModelSpace);
            AddLayer("0");
        }

        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId { get; }
        public ObjectId LayerTableId { get; }
        public ObjectId LayoutDictionaryId { get; }

        internal DBObject this[ObjectId id] => objects[id.Index];

        internal ObjectId Add(DBObject obj)
        {
            obj.ObjectId = new ObjectId(objects.Count);
            obj.Database = this;
            objects.Add(obj);
            return obj.ObjectId;
        }

        internal BlockTableRecord AddBlock(string name)
        {
            var record = new BlockTableRecord();
            ((BlockTable)this[BlockTableId]).Records.Add(name, Add(record));
            return record;
        }

        internal void AddLayer(string name)
        {
            ((LayerTable)this[LayerTableId]).Ids.Add(Add(new LayerTableRecord { Name = name }));
        }

        internal ObjectId LayerId(string name)
        {
            return ((LayerTable)this[LayerTableId]).First(id => ((LayerTableRecord)this[id]).Name.Equals(name, StringComparison.OrdinalIgnoreCase));
        }

        /// <summary>A layout with its own paper-space block.</summary>
        internal BlockTableRecord AddLayout(string name)
        {
            BlockTableRecord paperSpace = AddBlock("*Paper_Space_" + name);
            var layout = new Layout { LayoutName = name, BlockTableRecordId = paperSpace.ObjectId };
            ((DBDictionary)this[LayoutDictionaryId]).Entries.Add(name, Add(layout));
            return paperSpace;
        }
    }

    public class TransactionManager
    {
        readonly Database database;
        internal TransactionManager(Database database) { this.database = database; }
        public Transaction StartTransaction() { return new Transaction(database); }
    }

    /// <summary>Objects are changed in place: ending the transaction needs no further work.</summary>
    public class Transaction : IDisposable
    {
        readonly Database database;
        internal Transaction(Database database) { this.database = database; }
        public DBObject GetObject(ObjectId id, OpenMode mode) { return database[id]; }
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) { }
        public void Commit() { }
        public void Dispose() { }
    }

    public class DBObject : IDisposable
    {
        public ObjectId ObjectId { get; internal set; }
        internal Database Database;
        /// <summary>Closes the object; one that the drawing holds stays in it.</summary>
        public void Dispose() { }
    }

    public class BlockTable : DBObject
    {
        internal readonly Dictionary<string, ObjectId> Records = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
        public ObjectId this[string key] => Records[key];
    }

    public class BlockTableRecord : DBObject, IEnumerable<ObjectId>
    {
        public const string ModelSpace = "*Model_Space";
        readonly List<ObjectId> entities = new List<ObjectId>();

        /// <summary>A new entity takes the current layer.</summary>
        public ObjectId AppendEntity(Entity entity)
        {
            entity.Layer = entity.Layer ?? (string)Database.Variables["CLAYER"];
            entities.Add(Database.Add(entity));
            return entity.ObjectId;
        }

        public IEnumerator<ObjectId> GetEnumerator() { return entities.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class LayerTable : DBObject, IEnumerable<ObjectId>
    {
        internal readonly List<ObjectId> Ids = new List<ObjectId>();
        public IEnumerator<ObjectId> GetEnumerator() { return Ids.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public class LayerTableRecord : DBObject
    {
        public string Name { get; internal set; }
    }

    public class DBDictionary : DBObject, IEnumerable<DBDictionaryEntry>
    {
        internal readonly SortedDictionary<string, ObjectId> Entries = new SortedDictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);

        public IEnumerator<DBDictionaryEntry> GetEnumerator()
        {
            return Entries.Values.Select(id => new DBDictionaryEntry(id)).GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    public struct DBDictionaryEntry
    {
        internal DBDictionaryEntry(ObjectId value) { Value = value; }
        public ObjectId Value { get; }
    }

    public class Layout : DBObject
    {
        public string LayoutName { get; internal set; }
        public ObjectId BlockTableRecordId { get; internal set; }
    }

    public class LayoutManager
    {
        public static LayoutManager Current { get; } = new LayoutManager();
        public string CurrentLayout { get; internal set; }
    }

    public class Entity : DBObject
    {
        internal string Layer;
        internal virtual IEnumerable<Point3d> Vertices => Enumerable.Empty<Point3d>();
        internal virtual bool IsClosed => false;
    }

    public class Line : Entity
    {
        readonly Point3d startPoint, endPoint;
        public Line(Point3d start, Point3d end) { startPoint = start; endPoint = end; }
        internal override IEnumerable<Point3d> Vertices => new[] { startPoint, endPoint };
    }

    /// <summary>A lightweight polyline: 2D vertices, straight segments.</summary>
    public class Polyline : Entity
    {
        readonly List<Point2d> points = new List<Point2d>();

        public void AddVertexAt(int index, Point2d pt, double bulge, double startWidth, double endWidth)
        {
            points.Insert(index, pt);
        }

        public bool Closed { get; set; }
        internal override IEnumerable<Point3d> Vertices => points.Select(p => new Point3d(p.X, p.Y, 0));
        internal override bool IsClosed => Closed;
    }

    public class Polyline3d : Entity
    {
        readonly List<PolylineVertex3d> vertices = new List<PolylineVertex3d>();
        public void AppendVertex(PolylineVertex3d vertexToAppend) { vertices.Add(vertexToAppend); }
        public bool Closed { get; set; }
        internal override IEnumerable<Point3d> Vertices => vertices.Select(v => v.Position);
        internal override bool IsClosed => Closed;
    }

    public class PolylineVertex3d : DBObject
    {
        internal readonly Point3d Position;
        public PolylineVertex3d(Point3d point) { Position = point; }
    }

    public class Viewport : Entity
    {
        internal readonly HashSet<ObjectId> FrozenLayers = new HashSet<ObjectId>();
        public int Number { get; internal set; }
        public bool IsLayerFrozenInViewport(ObjectId layerId) { return FrozenLayers.Contains(layerId); }
    }

    public struct TypedValue
    {
        public TypedValue(int typeCode, object value = null)
        {
            TypeCode = (short)typeCode;
            Value = value;
        }

        public short TypeCode { get; }
        public object Value { get; }
    }

    public class ResultBuffer : IEnumerable, IDisposable
    {
        readonly List<TypedValue> values = new List<TypedValue>();
        public ResultBuffer(params TypedValue[] values) { this.values.AddRange(values); }
        public void Add(TypedValue value) { values.Add(value); }
        public TypedValue[] AsArray() { return values.ToArray(); }
        public IEnumerator GetEnumerator() { return values.GetEnumerator(); }
        public void Dispose() { }
    }
}
