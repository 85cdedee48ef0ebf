/*
 * Binds a list to a read-only grid, reopens one column for editing, and groups by Shop twice. It
 * checks that grouping keeps one template with the groups sorted. It also checks that a value
 * entered in the insertion row becomes a new item in the bound list.
 */
using System.ComponentModel;
using Obtaza.PrideLia.UI.Grids;
using Xunit;

namespace Obtaza.Tests.GridBase
{
    public class XGridBaseTests
    {
        public class Lodgement
        {
            public string Shop { get; set; }
            public string Reference { get; set; }
        }

        [Fact]
        public void ReadOnlyGridReopensOneColumnRegroupsAndTakesNewRowsFromItsInsertionRow()
        {
            BindingList<Lodgement> lodgements = new BindingList<Lodgement>();
            lodgements.Add(new Lodgement { Shop = "B", Reference = "b1" });
            lodgements.Add(new Lodgement { Shop = "A", Reference = "a1" });
            XGridBase grid = new XGridBase();
            grid.IsReadOnly = true;
            grid.InitializeGrid(lodgements, "Reference");
            grid.ShowColumn("Shop", 0, "Shop", 80);
            // Only this column is made editable in the otherwise read-only grid.
            grid.ShowColumn("Reference", 1, "Reference", 80).ReadOnly = false;
            grid.InitializeInsertionRow();

            grid.GroupBy("Shop", false);
            // Grouping twice by the same column still leaves one group template.
            grid.GroupBy("Shop", false);

            Assert.Single(grid.GroupTemplates);
            // The groups come out A then B, although B was added first.
            Assert.Equal(new object[] { "A", "B" }, new object[] { grid.Groups[0].Key, grid.Groups[1].Key });
            Assert.True(grid.DataRows[0].Cells["Shop"].ReadOnly);
            Assert.False(grid.DataRows[0].Cells["Reference"].ReadOnly);
            grid.InsertionRow.Cells["Shop"].Value = "A";
            grid.InsertionRow.Cells["Reference"].Value = "a2";
            // Ending the edit appends a new item to the bound list, so it holds 3 items with "a2"
            // last.
            grid.InsertionRow.EndEdit();
            Assert.Equal(3, lodgements.Count);
            Assert.Equal("a2", lodgements[2].Reference);
        }
    }
}
