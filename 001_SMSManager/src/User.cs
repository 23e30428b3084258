namespace SMSManager
{
    /// <summary>
    /// فئة المتسخدم العام التي سيعمل عليها النظام
    /// </summary>
    public class User
    {
        /// <summary>
        /// الرقم التعريفي المضاد من النظام
        /// </summary>
        public static int ID { get; set; }
        /// <summary>
        /// اسم المستخدم الذي سوف يضاف من النظام
        /// </summary>
        public static string UserName { get; set; }
        /// <summary>
        /// كلمة مرور المستخدم الدخول والسماح له تهيئة الجلسة وبدء العمل
        /// </summary>
        public static string Password { get; set; }
        /// <summary>
        /// أسم المستخدم المستلم كصاحب الحساب
        /// </summary>
        public static string Name { get; set; }
        /// <summary>
        /// بريد المستخدم الذي يسجل في حساب النظام
        /// </summary>
        public static string Email { get; set; }
        /// <summary>
        /// جوال المستخدم الذي يستلم كافة التنبيهات والرسائل الخاصة بالنظام
        /// </summary>
        public static string Mobile { get; set; }

        public static decimal Balance { get; set; }
        public static decimal HangedBalance { get; set; }
    }
}
