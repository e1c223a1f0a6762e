namespace ST.Common.EnumHub
{
    /// <summary>
    /// 登录方式枚举
    /// </summary>
    public enum LoginTypeEnum
    {
        /// <summary>
        /// 账号登录
        /// </summary>
        AccountPassword = 1,

        /// <summary>
        /// 手机号登录
        /// </summary>
        PhoneMessage
    }
}
