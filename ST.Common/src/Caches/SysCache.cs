/*
 * A static, process-wide cache of DataModel entries keyed by string, plus a separate list of paper
 * ids whose entries can be evicted together. CurrentID builds the key for the current screen from
 * three GlobalUser values, RefreshCache evicts every key listed in paperIds, and
 * RemoveCacheByChacheID evicts a single key.
 */
using ST.Common.WebApi;
using System.Collections.Generic;

namespace ST.Common.Caches
{
    /// <summary>
    /// 系统缓存
    /// </summary>
    public class SysCache
    {
        /// <summary>
        /// 数据缓存字典
        /// </summary>
        public static Dictionary<string, DataModel> DataModelDictionary = new Dictionary<string, DataModel>();

        /// <summary>
        /// 试卷Id缓存
        /// </summary>
        public static List<string> paperIds = new List<string>();
        /// <summary>
        /// 当前缓存ID
        /// </summary>
        public static string CurrentID
        {
            get
            {
                // The three values are concatenated in this order with no separator, so changing
                // any one of them gives a different key.
                return GlobalUser.SelectPaperNumber + GlobalUser.SelectedTopTab + GlobalUser.MenuType;
            }
        }
        /// <summary>
        /// 刷新缓存
        /// </summary>
        public static void RefreshCache(RefreshCacheType refreshCacheType)
        {
            switch (refreshCacheType)
            {
                case RefreshCacheType.paperIds:
                    // Only the listed keys are evicted; paperIds itself is left unchanged, and a
                    // listed id with no cached entry is skipped without error.
                    foreach (var id in paperIds)
                    {
                        DataModelDictionary.Remove(id);
                    }
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// 通过key移除缓存
        /// </summary>
        /// <param name="cacheID"></param>
        public static void RemoveCacheByChacheID(string cacheID)
        {
            // An unknown key leaves the dictionary unchanged.
            if (DataModelDictionary.ContainsKey(cacheID))
            {
                DataModelDictionary.Remove(cacheID);
            }
        }
    }
}
