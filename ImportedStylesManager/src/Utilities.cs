/*
 * Static helpers over the Revit API. They collect elements or element types by category or class,
 * find and create line styles, pick planar faces by orientation and check the type of the active
 * view. Each collector builds a fresh FilteredElementCollector and returns its results as a list.
 * CreateLineStyle relies on get_line_style_by_name so it never adds a style whose name already
 * exists. The view checks show their own dialog and return true when the check fails.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using RevitAPI = Autodesk.Revit.DB;

namespace Imported_Styles_Manager
{
    class Utilities
    {
        //gibt Liste aller Elemente einer Kategorie zurück
        public static IList<Element> getElements_of_category(BuiltInCategory kategori, Document doc)
        {

            ElementCategoryFilter cat_filter = new ElementCategoryFilter(kategori);
            IList<Element> elements = new FilteredElementCollector(doc).WherePasses(cat_filter).WhereElementIsNotElementType().ToElements();

            return elements;
        }

        public static IList<Element> getElementTypes_of_category(BuiltInCategory kategori, Document doc)
        {
            ElementCategoryFilter cat_filter = new ElementCategoryFilter(kategori);
            IList<Element> elements = new FilteredElementCollector(doc).WherePasses(cat_filter).WhereElementIsElementType().ToElements();

            return elements;
        }

        public static IList<Element> get_elements_of_category_in_view(BuiltInCategory kategori, RevitAPI.View view, Document doc)
        {

            ElementCategoryFilter cat_filter = new ElementCategoryFilter(kategori);
            // Passing the view id limits collection to elements visible in that view rather than
            // the whole document.
            IList<Element> elements = new FilteredElementCollector(doc, view.Id).WherePasses(cat_filter).WhereElementIsNotElementType().ToElements();

            return elements;
        }

        public static IList<Element> get_elements_of_class(System.Type elementClass, Document doc)
        {
            IList<Element> elements = new FilteredElementCollector(doc).OfClass(elementClass).WhereElementIsNotElementType().ToElements();

            return elements;
        }

        public static IList<RevitAPI.Element> get_elementTypes_of_class(System.Type elementClass, Document doc)
        {
            IList<RevitAPI.Element>
            elements = new FilteredElementCollector(doc).OfClass(elementClass).WhereElementIsElementType().ToElements();
            return elements;
        }

        public static GraphicsStyle get_line_style_by_name(string style_name, Document doc)
        {
            Categories categories = doc.Settings.Categories;
            CategoryNameMap subcategories = categories.get_Item(BuiltInCategory.OST_Lines).SubCategories;
            GraphicsStyle linestyle = null;

            // The loop does not stop at a match, so with duplicate names the last one wins. Null
            // means no subcategory of Lines has that name.
            foreach (Category item in subcategories)
            {
                if (item.Name == style_name)
                {
                    // Only the projection graphics style is returned, not the cut style.
                    linestyle = item.GetGraphicsStyle(GraphicsStyleType.Projection);
                }
            }

            return linestyle;
        }

        public static void CreateLineStyle(string linestylename, Document doc)
        {
            // Existing names are left untouched, so repeated calls with the same name create the
            // style only once.
            if (get_line_style_by_name(linestylename, doc) == null)
            {
                // The method opens and commits its own transaction, so it has to be called while
                // no other transaction is open on doc.
                using (Transaction t = new Transaction(doc))
                {
                    t.Start("Create LineStyle " + linestylename);
                    Categories categories = doc.Settings.Categories;
                    Category modelLinesCategory = categories.get_Item(BuiltInCategory.OST_Lines);
                    Category newSubcategory = categories.NewSubcategory(modelLinesCategory, linestylename);

                    doc.Regenerate();

                    //Manage new Subcategory's Properties
                    newSubcategory.SetLineWeight(1, GraphicsStyleType.Projection);
                    // The new style ends up with projection line weight 1 and black line colour
                    // (RGB 0, 0, 0).
                    newSubcategory.LineColor = new Autodesk.Revit.DB.Color(0, 0, 0);

                    t.Commit();
                }
            }

        }

        public static IList<PlanarFace> get_vertical_planefaces(FaceArray faces)
        {
            IList<PlanarFace> faceList = new List<PlanarFace>();


            foreach (RevitAPI.Face i in faces)
            {


                if (i is PlanarFace)
                {
                    PlanarFace face = i as PlanarFace;
                    if (face != null)
                    {
                        // A face is kept as long as its normal is neither +Z nor -Z, so sloped
                        // faces are kept along with truly vertical ones. Non-planar faces are
                        // skipped, and an empty FaceArray gives an empty list.
                        if (!face.FaceNormal.IsAlmostEqualTo(XYZ.BasisZ) && !face.FaceNormal.IsAlmostEqualTo(XYZ.BasisZ.Negate()))
                        {
                            faceList.Add(face);
                        }
                    }
                }
            }

            return faceList;
        }

        public static PlanarFace get_top_planeface(FaceArray faces)
        {
            PlanarFace top_face = null;


            foreach (RevitAPI.Face i in faces)
            {

                if (i is PlanarFace)
                {
                    PlanarFace face = i as PlanarFace;
                    if (face != null)
                    {
                        // Returns the first planar face whose normal is almost +Z. If none is
                        // found, the null top_face is returned.
                        if (face.FaceNormal.IsAlmostEqualTo(XYZ.BasisZ))
                        {
                            return face;
                        }
                    }
                }
            }

            return top_face;
        }

        public static bool check_plan_view(RevitAPI.View active_view)
        {
            // The sense is inverted: true means the view is not a plan and the user has already
            // been told, while false means the command may go on.
            bool failed = false;

            if (active_view is ViewPlan)
            { }
            else
            {
                failed = true;
                TaskDialog.Show("Failure", "Please use this command in a Plan View!");
            }

            return failed;
        }

        public static bool check_section_view(RevitAPI.View active_view)
        {
            bool failed = false;

            // Same pattern as check_plan_view, testing for ViewSection instead.
            if (active_view is ViewSection)
            { }
            else
            {
                failed = true;
                TaskDialog.Show("Failure", "Please use this command in a Section View!");
            }

            return failed;
        }
    }
}
