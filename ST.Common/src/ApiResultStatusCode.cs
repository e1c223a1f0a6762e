/*
 * Numeric API result codes for a failed login check and a network error.
 */
namespace ST.Common
{
    public class ApiResultStatusCode
    {
        /// <summary>
        /// 用户未登录
        /// </summary>
        public static readonly int LoginVerifyFailed = 4001;

        public static readonly int NetError = 40400;
    }
}
