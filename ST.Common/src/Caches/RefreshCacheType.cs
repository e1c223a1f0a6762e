namespace ST.Common.Caches
{
    /// <summary>
    /// Selects which entries RefreshCache drops; values without a case do nothing.
    /// </summary>
    public enum RefreshCacheType
    {
        /// <summary>
        /// 根据试卷Id刷新缓存
        /// </summary>
        paperIds,
    }
}
