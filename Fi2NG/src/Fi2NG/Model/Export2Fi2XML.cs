/*
 * Writes one Fi2 XML file per selected level from pre-collected room data, and provides geometry
 * helpers for room outlines. For each level, a fresh creator builds a property → building → floor
 * → room tree. Nodes are reused when their GUIDs already appeared on that level. Each room then
 * gets BTA, BRA and NTA area items, whose outlines come from GetBoundary and are converted to Fi2
 * points by GetListPoints. A single counter, guidId, runs across all levels and is raised before
 * each generated ID, so generated IDs within one run never repeat. The other helpers rotate points
 * about Z, compute a signed loop area and drop near-duplicate points.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.IO;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Fi2NG.Model.Classes;
using static Fi2NG.Model.Classes.ExportOptions;
using static Fi2NG.Model.Albenix_Utilities;
using BeltaRen.CQFi2Xml;

namespace Fi2NG.Model
{
    public static partial class Export2Fi2XML
    {
        /// <summary>
        /// Door, wall and room property tables shared by the class; only the v1.22 writer receives
        /// them.
        /// </summary>
        private static Dictionary<int, List<List<string>>> doorProp;
        private static Dictionary<int, List<List<string>>> wallProp;
        private static Dictionary<int, List<List<string>>> roomProp;

        /// <summary>
        /// Returns true once every level has been processed, even if rooms were skipped, and false
        /// if any exception ends the run. Files already written for earlier levels stay on disk in
        /// that case.
        /// </summary>
        public static Boolean ExportRooms2Fi2XML_NG(Document doc, IList<Level> levelsToExport, String _path, IList<Fi2Room> fi2Rooms, String phaseToExport, ExportFormat exportFormat, string LevelATempParameter, ExportOrientation exportOrientation)
        {
            // A backslash is appended so the file name can be concatenated directly onto the
            // folder path below.
            var path = _path + @"\";

            try
            {
                // Starts at 1 and is increased before each use, so the first generated ID is
                // "ID000002". In the format string, "I" and "D" are literal characters and the
                // zeros pad the number to six digits.
                var guidId = 1;
                var skippedRooms = new List<string>();
                var strMessage = "";
                var fileCount = 0;

                foreach (Level level in levelsToExport)
                {
                    // Initzialise creator
                    var properyDic = new Dictionary<String, CQFi2Property>();
                    var structureDic = new Dictionary<String, CQFi2Structure>();
                    // These lookups are recreated for each level, so nodes are shared only between
                    // rooms on the same level; each level's file carries its own property and
                    // building nodes.
                    var floorDic = new Dictionary<String, CQFi2Floor>();

                    var roomsInLevel = fi2Rooms.Where(r => r.Level == level.Name).ToList();

                    // Creator initzialisation
                    var creator = new CQFi2Creator();
                    creator.Propertyviewitem = "fi2propertyview_006";
                    var PropertyList = creator.CreatePropertyList();

                    // Reset for each level. Any room on the level whose three designations are all
                    // non-empty overwrites it, so the last such room decides the prefix passed to
                    // the writer.
                    var Fi2PreFix = "ID_";

                    foreach (var mRoom in roomsInLevel)
                    {
                        // Rooms without a location are excluded from the export
                        if (mRoom.Location == null)
                        {
                            continue;
                        }

                        if (mRoom.XMLPlan.Fastighetsbeteckning != "" &&
                            mRoom.XMLPlan.Byggnadsbeteckning != "" &&
                            mRoom.XMLPlan.Planbeteckning != "")
                        {
                            Fi2PreFix = "ID_" + mRoom.XMLPlan.Fastighetsbeteckning + "_" +
                                        mRoom.XMLPlan.Byggnadsbeteckning + "_" +
                                        mRoom.XMLPlan.Planbeteckning;
                        }


                        //Try create proerty, if we can't continue
                        CQFi2Property property = null;

                        // The hierarchy is built top-down: property, then building under it, then
                        // floor under that. A room missing any of the three GUIDs is listed in
                        // skippedRooms and skipped, so no partial branch is written for it.
                        if (mRoom.XMLPlan.Fastighets_GUID != null)
                        {
                            // The GUID string is the dictionary key. The first room with a given
                            // key creates and fills the node; later rooms with the same key only
                            // fetch it.
                            var FastigheId = mRoom.XMLPlan.Fastighets_GUID;
                            // Create property if it doesn't exist
                            if (!properyDic.ContainsKey(FastigheId))
                            {
                                property = creator.CreateProperty(PropertyList);
                                properyDic.Add(FastigheId, property);
                                property.Description = "Fastighetsid";
                                if (mRoom.XMLPlan.Fastighetsbeteckning != null)
                                {
                                    property.Fi2prop_sysids = mRoom.XMLPlan.Fastighetsbeteckning;
                                }
                                property.Fi2prop_ids = FastigheId;
                                property.Owner = "Telsatra";
                                guidId++;
                                property.Fi2Itemid = guidId.ToString("ID000000");
                            }

                            // Fetched again so that both the new-node and the existing-node cases
                            // end with property pointing to the stored node.
                            property = properyDic[FastigheId];
                        }
                        else
                        {
                            skippedRooms.Add("Room (ID): " + mRoom.Name + " (" + mRoom.Id + ")");
                            continue;
                        }

                        //Try create structure, if we can't continue
                        CQFi2Structure structure = null;

                        if (mRoom.XMLPlan.Byggnads_GUID != null)
                        {
                            var ByggnadsId = mRoom.XMLPlan.Byggnads_GUID;
                            if (!structureDic.ContainsKey(ByggnadsId))
                            {
                                structure = creator.Createstructure(property);
                                structureDic.Add(ByggnadsId, structure);
                                structure.Fi2struct_ids = ByggnadsId;
                                structure.Description = "Byggnadsid";
                                if (mRoom.XMLPlan.Byggnadsbeteckning != null)
                                {
                                    structure.Fi2struct_sysids = mRoom.XMLPlan.Byggnadsbeteckning;
                                }
                                structure.Fi2struct_ids = ByggnadsId;
                                structure.Owner = "Telsatra";
                                guidId++;
                                structure.Fi2Itemid = guidId.ToString("ID000000");
                            }
                            // Same create-or-reuse pattern as the property. The new building is
                            // attached under the property found above, so a building GUID seen
                            // under a different property on the same level stays under the first
                            // one.
                            structure = structureDic[ByggnadsId];
                        }
                        else
                        {
                            skippedRooms.Add("Room (ID): " + mRoom.Name + " (" + mRoom.Id + ")");
                            continue;
                        }

                        //Try create floor, if we can't continue
                        CQFi2Floor floor = null;

                        if (mRoom.XMLPlan.Plan_GUID != null)
                        {
                            var PlanId = mRoom.XMLPlan.Plan_GUID;
                            if (!floorDic.ContainsKey(PlanId))
                            {
                                floor = creator.CreateFloor(structure);
                                floorDic.Add(PlanId, floor);
                                floor.Fi2spsys_Class = "Floor";
                                floor.Fi2spsys_sysids = PlanId;
                                if (mRoom.XMLPlan.Planbeteckning != null)
                                {
                                    floor.Fi2spsys_ids = mRoom.XMLPlan.Planbeteckning;
                                }
                                floor.Owner = "Telsatra";
                                floor.Description = "Planid";
                                // The level's A-temp value is read from the parameter named by the
                                // caller; a value of exactly zero leaves Fi2Atemp unset on the
                                // floor.
                                if (level.LookupParameter(LevelATempParameter).AsDouble() != 0)
                                {
                                    floor.Fi2Atemp = level.LookupParameter(LevelATempParameter).AsDouble();
                                }

                                guidId++;
                                floor.Fi2Itemid = guidId.ToString("ID000000");
                            }
                            floor = floorDic[PlanId];
                        }
                        else
                        {
                            skippedRooms.Add("Room (ID): " + mRoom.Name + " (" + mRoom.Id + ")");
                            continue;
                        }

                        // Each room always gets a new space node under its floor. Rooms are never
                        // merged, even if two share a GUID.
                        var pSpace = creator.CreateRoom(floor);
                        if (mRoom.GUID != null)
                        {
                            pSpace.Fi2Itemid = mRoom.GUID;
                        }
                        if (mRoom.Number != null)
                        {
                            pSpace.Fi2Space_sysids = mRoom.Number;

                        }
                        if (mRoom.Name != null)
                        {
                            pSpace.Fi2Space_name = mRoom.Name;

                        }
                        if (mRoom.Zone != null)
                        {
                            pSpace.FI2Space_Department = mRoom.Zone;

                        }
                        if (mRoom.Phase != null)
                        {
                            pSpace.Fi2Space_Status = mRoom.Phase;

                        }
                        if (mRoom.Comments != null)
                        {
                            pSpace.FI2Space_Comments = mRoom.Comments;
                        }
                        if (mRoom.CustomParameters != null)
                        {
                            pSpace.CustomParameters = mRoom.CustomParameters;
                        }

                        pSpace.Fi2Space_Class = "NOT IMPLEMENTED";
                        pSpace.Fi2Space_Function = "NOT IMPLEMENTED";

                        // The counter jumps by two for each room, e.g. from 4 to 6, giving
                        // Fi2Space_ids "ID000006".
                        guidId = guidId + 2;

                        pSpace.Fi2Space_ids = guidId.ToString("ID000000");
                        pSpace.Fi2Space_AverageHeight = -1;
                        pSpace.Owner = "Telsatra";
                        pSpace.Fi2Description = "Room";
                        //Creating Areas
                        var areaCounter = 0;

                        // Walks every value of XmlAreaType but keeps only BRA, BTA and NTA, so
                        // each exported room gets exactly these three area items in enum
                        // declaration order.
                        foreach (XmlAreaType areaType in Enum.GetValues(typeof(XmlAreaType)))
                        {
                            if (areaType.Equals(XmlAreaType.BRA) || areaType.Equals(XmlAreaType.BTA) || areaType.Equals(XmlAreaType.NTA))
                            {
                                var pAreaitem = creator.CreateArea(pSpace);

                                var valid2Create = true;
                                switch (areaType)
                                {
                                    case XmlAreaType.BTA:
                                        pAreaitem.AreaName = CQFi2Appareaitem.AreaNames.BTA;
                                        break;
                                    case XmlAreaType.BRA:
                                        pAreaitem.AreaName = CQFi2Appareaitem.AreaNames.BRA;
                                        break;
                                    case XmlAreaType.NTA:
                                        pAreaitem.AreaName = CQFi2Appareaitem.AreaNames.NTA;
                                        break;
                                    default:
                                        valid2Create = false;
                                        break;
                                }

                                if (valid2Create)
                                {

                                    pAreaitem.Owner = "Telsatra";
                                    // The room id is set first because the area item is passed to
                                    // GetBoundary before it is replaced below. GetListPoints
                                    // copies this value into the geometry's Fi2Itemid.
                                    pAreaitem.Fi2Itemid = mRoom.Id.ToString();

                                    var geomdef = new CQFi2Elementcomponent();

                                    // Geometry is computed only when the room's value for this
                                    // area type is positive. Otherwise the empty component created
                                    // above stays in place and is still handed to CreateGeomDef.
                                    if ((mRoom.BRA > 0 && areaType.Equals(XmlAreaType.BRA)) || (mRoom.BTA > 0 && areaType.Equals(XmlAreaType.BTA)) || (mRoom.NTA > 0 && areaType.Equals(XmlAreaType.NTA)))
                                    {
                                        geomdef = GetBoundary(doc, mRoom, pAreaitem, areaType, exportOrientation);

                                    }

                                    // Replaces the room id used during GetBoundary with a
                                    // generated ID, again stepping by two, e.g. 6 → 8 gives
                                    // "ID000008".
                                    guidId += 2;
                                    pAreaitem.Fi2Itemid = guidId.ToString("ID000000");
                                    areaCounter++;


                                    // A null here comes from the boundary path, e.g. when
                                    // GetListPoints catches an exception; the area item is then
                                    // kept without geometry.
                                    if (geomdef != null)
                                    {
                                        geomdef = creator.CreateGeomDef(pAreaitem, geomdef);
                                        geomdef.Fi2Elementcomponent_Class = "ElementComponent";
                                        geomdef.Fi2Elementcomponent_Descripetion = "";
                                        geomdef.Fi2Elementcomponent_sysids = "";
                                        geomdef.Owner = "Telsatra";
                                        pAreaitem.GeomDefs.Add(geomdef);
                                    }
                                }
                            }
                        }
                    }

                    // The list is attached to the creator only after all rooms on the level have
                    // been added.
                    creator.lstPropertylist = PropertyList;

                    if (!Directory.Exists(path))
                    {
                        System.IO.Directory.CreateDirectory(path);
                    }

                    // Remove invalid letters in phasename and levelname before export
                    var phaseString = phaseToExport;
                    var levelName = level.Name;

                    // Each character that is invalid in a file name becomes '-', e.g. level "Plan
                    // 1/2" turns into "Plan 1-2", so the name built from model, level and phase is
                    // a single valid file name.
                    foreach (var c in Path.GetInvalidFileNameChars())
                    {
                        phaseString = phaseString.Replace(c, '-');
                        levelName = levelName.Replace(c, '-');
                    }

                    // Create path to xml file
                    var strPath = path + Path.GetFileNameWithoutExtension(doc.PathName) + " " + levelName + " " + phaseString + ".xml";

                    //Chose export format
                    switch (exportFormat)
                    {
                        // The two v1.31 writers take the ID prefix; the v1.22 writer instead takes
                        // an image name, the folder, a timestamp and the three property tables.
                        case ExportFormat.Fi2XMLv131Telsatra:
                            PropertyList.WriteXML_v131_Telsatra(strPath, true, Fi2PreFix);
                            break;
                        case ExportFormat.Fi2XMLv131:
                            PropertyList.WriteXML_v131(strPath, true, Fi2PreFix);
                            break;
                        case ExportFormat.Fi2XMLv122:
                            // Removes the last four characters (".xml") and adds ".tif", then
                            // keeps only the file name, e.g. "House Plan 1-2 New.tif".
                            PropertyList.WriteXML_v122(strPath, Path.GetFileName(strPath.Remove(strPath.Length - 4) + ".tif"),
                                path, DateTime.Now.ToString(), "x", doorProp, wallProp, roomProp);
                            break;
                    }
                    
                    // Only files that actually exist after writing are counted and listed in
                    // strMessage.
                    if (File.Exists(strPath))
                    {
                        strMessage += Path.GetFileName(strPath) + "\n";
                        fileCount++;
                    }
                }

                return true;
            }
            catch (Exception error)
            {
                // Any failure in any level aborts the remaining levels; the dialog shows the
                // exception message.
                TaskDialog.Show("R 367", error.Message + "\nError generating xml nodes");
                return false;
            }
        }

        /// <summary>
        /// Pairs a curve loop with an area value and display text; ToString returns Text, so
        /// instances show that text wherever they are displayed as strings.
        /// </summary>
        private class CurveLoopWithArea
        {
            public string Text = "";

            public CurveLoop curveloop;
            public double area;

            public override string ToString()
            {
                return Text;
            }
        }

        /// <summary>
        /// Rotates each point about the Z axis through the origin by the negated angle, returning a
        /// new list and leaving the input untouched. For example, radians = π/2 maps (1,0,0) to
        /// (0,-1,0).
        /// </summary>
        private static List<XYZ> transform_points(List<XYZ> points,double radians)
        {
            var newList = new List<XYZ>();
            var rotation = Transform.CreateRotationAtPoint(XYZ.BasisZ, -radians, XYZ.Zero);
            foreach (XYZ p in points)
            {
                newList.Add(rotation.OfPoint(p));
            }
            return newList;
        }

        /// <summary>
        /// Computes the loop's area projected onto the XY plane using the shoelace formula over the
        /// tessellated points; Z is ignored. The result is positive for counter-clockwise loops and
        /// negative for clockwise ones.
        /// </summary>
        private static double GetSignedCurveLoopArea(CurveLoop loop)
        {
            List<UV> xy_points = new List<UV>();
            foreach (Curve curve in loop)
            {
                // Tessellated curves share endpoints, so consecutive duplicate points occur. A
                // zero-length edge adds nothing to the sum, so the area is unaffected.
                XYZ[] tess = curve.Tessellate().ToArray();

                foreach (XYZ t in tess)
                {
                    xy_points.Add(new UV(t.X, t.Y));
                }
            }
            int n = xy_points.Count;

            // Each term is x_i times (y_next − y_prev), with wrap-around at both ends. For the
            // square (0,0),(1,0),(1,1),(0,1), the terms are 0, 1, 1 and 0, so the sum is 2 and the
            // area is 1. At least two points are needed for these indices.
            double a = xy_points[0].U * (xy_points[1].V - xy_points[n - 1].V);
            for (int i = 1; i < (n - 1); i++)
            {
                a += xy_points[i].U * (xy_points[i + 1].V - xy_points[i - 1].V);
            }
            a += xy_points[n - 1].U * (xy_points[0].V - xy_points[n - 2].V);

            return .5 * a;
        }


        /// <summary>
        /// Removes, in place, every point almost equal to an earlier one, keeping first occurrences
        /// in their original order. It returns the same list instance, or null after showing a
        /// dialog on error.
        /// </summary>
        private static List<XYZ> GetDistinctPts(List<XYZ> lstDistinctPt)
        {
            try
            {
                for (int i = 0; i < lstDistinctPt.Count; i++)
                {
                    for (int j = i + 1; j < lstDistinctPt.Count; j++)
                    {
                        if (lstDistinctPt[i].IsAlmostEqualTo(lstDistinctPt[j]))
                        {
                            lstDistinctPt.RemoveAt(j);
                            // After removal, the next element shifts into index j, so j is stepped
                            // back to compare that element too.
                            j--;
                        }
                    }
                }
                return lstDistinctPt;
            }
            catch (Exception error)
            {
                TaskDialog.Show("R 562", error + " Error Distince Points");
                return null;
            }
        }

        /// <summary>
        /// Converts the outer loop and each hole loop from XYZ to Fi2 points, one inner list per
        /// hole in the given order. It returns null if an exception is caught.
        /// </summary>
        private static CQFi2Elementcomponent GetListPoints(List<XYZ> lstOuter, List<IList<XYZ>> lstHoles, CQFi2Appareaitem areaItem)
        {
            var outlist = new List<CQFi2Points>();
            var holeList = new List<List<CQFi2Points>>();
            try
            {
                var geomdef = new CQFi2Elementcomponent();
                geomdef.Fi2Itemid = areaItem.Fi2Itemid;

                // A null hole list or null outer list yields an empty list rather than null, so
                // the component always carries both collections.
                if (lstHoles != null)
                {
                    foreach (IList<XYZ> hole in lstHoles)
                    {
                        var lstPoints = new List<CQFi2Points>();
                        for (int i = 0; i < hole.Count; i++)
                        {
                            lstPoints.Add(new CQFi2Points(hole[i].X, hole[i].Y, hole[i].Z));
                        }
                        holeList.Add(lstPoints);
                    }
                }

                if (lstOuter != null)
                {
                    for (int i = 0; i < lstOuter.Count; i++)
                    {
                        outlist.Add(new CQFi2Points(lstOuter[i].X, lstOuter[i].Y, lstOuter[i].Z));
                    }
                }
                geomdef.OuterCurve = outlist;
                geomdef.InnerCurves = holeList;
                return geomdef;
            }
            catch (Exception error)
            {
                TaskDialog.Show("R 614", error + "\nError in GetListPoints");
                return null;
            }
        }
    }
}
