using cwUDTDEF;

namespace LORRELIO
{
    public partial class EDMDDataSetBody : EDMDBase
    {
        /// <summary>
        /// AddItem in the form the keep-out writer calls it: numAdd is the sequence (0 the baseline
        /// side, 1 the changed side); no board info.
        /// </summary>
        private void AddItem(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix,
            ref EDMDChanges changes, int numAdd = 0)
        {
            AddItem(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, null, numAdd, ref changes);
        }

        /// <summary>
        /// AddItem_New in the form the keep-out writer calls it: schema holds the layers, numAdd is the
        /// sequence, ecadRef the transaction id to keep, prevHist the earlier history records,
        /// branchInstance the parent instance of a child item (isChildItem).
        /// </summary>
        private void AddItem_New(clsBaseComponent geometry, clsBaseComponent component, ref EDMDItem brdAssyItem,
            UnitsEnum units, AngularUnitsEnum angUnits, bool baseLine, string scope, string prefix,
            ref EDMDChanges changes, ref clsLayer[] schema, int numAdd = 0, string ecadRef = "",
            EDMDHistoryRecord[] prevHist = null, clsInstance branchInstance = null, bool isChildItem = false)
        {
            AddItem_New(geometry, component, ref brdAssyItem, units, angUnits, baseLine, scope, prefix, null, numAdd,
                ref changes, ref schema, -1, 1, null, ecadRef, prevHist, branchInstance, isChildItem);
        }
    }
}
