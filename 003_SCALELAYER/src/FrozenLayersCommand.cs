/*
 * Returns, to a LISP caller, the names of the layers frozen in one viewport of the current layout,
 * picked by the viewport number given as the first argument. It walks every layout entry, skips
 * all but the one named as the current layout, and scans that layout's block record for viewports
 * whose Number matches. It then tests each layer in the layer table and adds each frozen layer's
 * name between ListBegin and ListEnd markers.
 */
using GrxCAD.Runtime;
using GrxCAD.Geometry;
using GrxCAD.DatabaseServices;
using GrxCAD.ApplicationServices;

namespace SCALE_LAYER
{
    public class FrozenLayersCommand
    {
        /// <summary>
        /// The attribute exposes the method to LISP under this name, and the arguments arrive as a
        /// ResultBuffer.
        /// </summary>
        [LispFunction("getFrozenLayersInViewport")]
        public object getFrozenLayersInViewport(ResultBuffer args)
        {
            ResultBuffer newRes = new ResultBuffer();
            // Only the first element is read, and it is unboxed straight to short at the viewport
            // test, so the caller must pass a short there.
            TypedValue[] typedValue = args.AsArray();
            bool listBegun = false;
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction myT = db.TransactionManager.StartTransaction())
            {
                using (DBDictionary layoutDict = (DBDictionary)myT.GetObject(db.LayoutDictionaryId, OpenMode.ForRead))
                {
                    LayerTable layerTable = (LayerTable)myT.GetObject(db.LayerTableId, OpenMode.ForRead);
                    foreach (DBDictionaryEntry entry in layoutDict)
                    {
                        using (Layout lay = (Layout)myT.GetObject(entry.Value, OpenMode.ForRead))
                        {
                            // Layouts are matched by name against the layout manager's current
                            // layout, so viewports on other layouts are never examined.
                            if (lay.LayoutName != LayoutManager.Current.CurrentLayout)
                                continue;
                            BlockTableRecord btr = (BlockTableRecord)myT.GetObject(lay.BlockTableRecordId, OpenMode.ForRead);
                            foreach (ObjectId oid in btr)
                            {
                                // Entities that are not viewports come back null from the as-cast
                                // and are skipped.
                                Viewport viewport = myT.GetObject(oid, OpenMode.ForRead) as Viewport;
                                if (viewport != null && viewport.Number == (short)typedValue[0].Value)
                                {
                                    foreach (ObjectId lrId in layerTable)
                                    {
                                        if (viewport.IsLayerFrozenInViewport(lrId))
                                        {
                                            LayerTableRecord ltr = (LayerTableRecord)myT.GetObject(lrId, OpenMode.ForRead);
                                            // listBegun records whether the list has been opened, so
                                            // ListBegin is written once, before the first name,
                                            // and ListEnd later only if a name was added.
                                            if (!listBegun)
                                            {
                                                newRes.Add(new TypedValue((int)LispDataType.ListBegin));
                                                listBegun = true;
                                            }
                                            newRes.Add(new TypedValue((int)LispDataType.Text, ltr.Name));
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                myT.Commit();
            }
            if (listBegun)
            {
                newRes.Add(new TypedValue((int)LispDataType.ListEnd));
            }
            // For example, with layers A and B frozen the buffer holds ListBegin, "A", "B",
            // ListEnd; with none frozen it holds nothing.
            return newRes;
        }
    }
}
