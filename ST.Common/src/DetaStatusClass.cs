namespace ST.Common
{
    /// <summary>
    /// Registration states the licence server can give a user (UserConfig.DataStatusFlg).
    /// </summary>
    public class DetaStatusClass
    {
        public enum DetaStatus
        {
            NEEDCHECK_STATUS = 3,
            DELUSER_STATUS = 4,
            DISABLEDONLY_STATUS = 5
        }
    }
}
