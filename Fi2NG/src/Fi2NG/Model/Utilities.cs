/*
 * Wraps FilteredElementCollector queries that fetch elements of a category or class from a Revit
 * document, either across the whole model or limited to one view, and split into instances or
 * element types. It also converts an internal area value into the document's display area unit,
 * and builds a view name that no existing view uses by appending a numbered suffix.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.Revit.DB;

namespace Fi2NG.Model
{
    using View = Autodesk.Revit.DB.View;

    internal class Utilities
    {
        public static IList<Element> getElements_of_category(BuiltInCategory kategori, Document doc)
        {
            ElementCategoryFilter filter = new(kategori);
            return new FilteredElementCollector(doc).WherePasses(filter).WhereElementIsNotElementType().ToElements();
        }

        public static IList<Element> getElementTypes_of_category(BuiltInCategory kategori, Document doc)
        {
            ElementCategoryFilter filter = new(kategori);
            return new FilteredElementCollector(doc).WherePasses(filter).WhereElementIsElementType().ToElements();
        }


        /// <summary>
        /// Passing view.Id limits the collector to elements visible in that view rather than the
        /// whole document.
        /// </summary>
        public static IList<Element> get_elements_of_category_in_view(BuiltInCategory kategori, View view, Document doc)
        {
            ElementCategoryFilter filter = new ElementCategoryFilter(kategori);
            return new FilteredElementCollector(doc, view.Id).WherePasses(filter).WhereElementIsNotElementType().ToElements();
        }

        /// <summary>
        /// Runs the same view-scoped query as above but copies only each element's Id into a new
        /// list, keeping collector order.
        /// </summary>
        public static IList<ElementId> getElement_ids_in_view(BuiltInCategory kategori, Document document, View view)
        {
            IList<ElementId> ids = new List<ElementId>();
            ElementCategoryFilter filter = new ElementCategoryFilter(kategori);
            IList<Element> collection =
                new FilteredElementCollector(document, view.Id).WherePasses(filter).WhereElementIsNotElementType().ToElements();
            foreach (Element el in collection)
            {
                ids.Add(el.Id);
            }

            return ids;
        }

        public static IList<Element> get_elements_of_class(Type elementClass, Document doc)
        {
            return new FilteredElementCollector(doc).OfClass(elementClass).WhereElementIsNotElementType().ToElements();
        }

        public static IList<Element> get_elementTypes_of_class(Type elementClass, Document doc)
        {
            return new FilteredElementCollector(doc).OfClass(elementClass).WhereElementIsElementType().ToElements();
        }

        public static double convert_area(Document doc, double area)
        {
            // Reads the unit the document displays areas in, so the result follows project
            // settings; rounding then keeps one decimal place.
            ForgeTypeId unitTypeId = doc.GetUnits().GetFormatOptions(SpecTypeId.Area).GetUnitTypeId();
            return Math.Round(UnitUtils.ConvertFromInternalUnits(area, unitTypeId), 1);
        }

        public static string GetUniqueViewName (Document doc, string baseName)
        {
            var existingNames = new FilteredElementCollector(doc)
                .OfClass(typeof(View))
                .Cast<View>()
                .Select(v => v.Name)
                .ToHashSet();

            if (!existingNames.Any(x => x == baseName)) return baseName;
            // Example: with Plan and Plan (1) taken, the loop tries Plan (1), then Plan (2), and
            // returns Plan (2). Name matching is exact and case-sensitive.
            int suffix = 1;
            string newName;
            do
            {
                newName = $"{baseName} ({suffix})";
                suffix++;
            } while (existingNames.Contains(newName));

            return newName;
        }
    }
}
