/*
 * Keeps a static, process-wide registry of the tokens that BOM items' update requests used, keyed
 * by id. addTokensFromItem adds one entry per id in an item's comma-separated list, and resetAll
 * empties both the registry and the header-token list.
 */
using System;
using System.Collections.Generic;

namespace TorviTo
{
    public class UpdReqUsedObjData
    {
        public string id;
        public string MainPartId;
        public System.Collections.ArrayList tokens;
        public bool m_bQuantityIsUsedAsSPQuantInModel;
        public bool m_bHasGeometryTokens;

        public UpdReqUsedObjData() {
            id = "";
            MainPartId = "";
            tokens = new System.Collections.ArrayList();
            m_bQuantityIsUsedAsSPQuantInModel = false;
            m_bHasGeometryTokens = false;
        }
    }


    public static class BomUpdReqUsedObjDataTracker
    {
        public static Dictionary<string, UpdReqUsedObjData> m_ObjsInfo = new Dictionary<string,UpdReqUsedObjData>();
        public static System.Collections.ArrayList m_UsedHeaderTokens = new System.Collections.ArrayList();
        public static void addTokensFromItem(BomItem _item, System.Collections.ArrayList _tokens) {
            string sIds = _item.UpdReqUsedIds;
            // Split keeps empty pieces, so "a,,b" yields "a", "", "b" and registers an empty id.
            foreach (string id in sIds.Split(',')) {
                UpdReqUsedObjData data = new UpdReqUsedObjData();
                data.id = id;
                data.MainPartId = _item.MainPartId;
                data.m_bQuantityIsUsedAsSPQuantInModel = _item.m_bQuantityIsUsedAsSPQuantInModel;
                // The list is assigned by reference, so every id from this call shares one list
                // instance.
                data.tokens = _tokens;
                // The first registration of an id wins, and later items with the same id are
                // ignored.
                if(!m_ObjsInfo.ContainsKey(id))
                    m_ObjsInfo.Add(id, data);
            }
        }

        public static void resetAll() {
            m_ObjsInfo.Clear();
            m_UsedHeaderTokens.Clear();
        }
    }


}
