// The program's image resources, as blank placeholders: the original pictures are not part of
// the shipped sources, so every entry is an empty image (or icon) of the size its name gives.
namespace A
{
    /// <summary>
    /// Every member of this class is static, so callers read images straight off A.B without making
    /// an instance. Each image getter returns whatever GarroNex.BlankImages.Bitmap or
    /// GarroNex.BlankImages.Icon gives for the number it passes.
    /// </summary>
    internal class B
    {
        /// <summary>
        /// Holds the resource manager once it has first been asked for. It is assigned only inside
        /// the ResourceManager getter, so it stays null until someone reads that property.
        /// </summary>
        private static System.Resources.ResourceManager _resourceManager;

        /// <summary>Handed to the plug-ins; it answers every image name with a blank image.</summary>
        internal static System.Resources.ResourceManager ResourceManager
        {
            // The manager is created lazily. The first read builds a BlankResourceManager and
            // stores it in _resourceManager, and later reads return that stored object instead of
            // building another.
            get
            {
                // A null field means the property has not been read yet. Nothing in this class
                // clears the field once it is set, so reads after the first skip construction.
                if (_resourceManager == null)
                    _resourceManager = new global::GarroNex.BlankImages.BlankResourceManager();
                // The caller gets the stored instance, so code that keeps the returned manager and
                // code that reads the property again hold the same object.
                return _resourceManager;
            }
        }

        /// <summary>
        /// All properties typed System.Drawing.Icon end in "16icon" and all ask BlankImages.Icon
        /// for size 16. No icon here comes in 24 or 32.
        /// </summary>
        internal static System.Drawing.Icon BankedService16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        /// <summary>
        /// Each Bitmap property passes BlankImages.Bitmap the number its name ends with. For
        /// example, Cancel16, Cancel24 and Cancel32 request sizes 16, 24 and 32.
        /// </summary>
        internal static System.Drawing.Bitmap Cancel16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        /// <summary>
        /// Only twelve names have a 24 variant: Cancel, CustomFields, Labor, Loan, MiscExpense, OK,
        /// OutsideService, Part, ScheduledUser, Task, Travel and Unit. Code that appends 24 to any
        /// other name refers to a property that does not exist and will not compile.
        /// </summary>
        internal static System.Drawing.Bitmap Cancel24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Cancel32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        /// <summary>
        /// Nothing in this class keeps a returned image. Whether two reads of the same property
        /// give one shared object depends only on what BlankImages returns.
        /// </summary>
        internal static System.Drawing.Bitmap ClientNotes16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap ClientNotes32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Contract16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Contract32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap ConvertScheduledUserToLabor16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap ConvertScheduledUserToLabor32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap CustomFields16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap CustomFields24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap CustomFields32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Delete16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Delete32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Documents16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        /// <summary>
        /// Documents has both a Bitmap and an Icon at size 16. The "icon" suffix keeps the two
        /// names apart, and because the return types differ, a caller that needs an Icon must read
        /// Documents16icon.
        /// </summary>
        internal static System.Drawing.Icon Documents16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Documents32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Edit16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Edit32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        /// <summary>
        /// FlagBlack16, GreenRightArrow16 and Memo16 exist in one size only. Code that wants them
        /// larger has no property to read.
        /// </summary>
        internal static System.Drawing.Bitmap FlagBlack16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap FollowUp16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap FollowUp32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap GenerateUnit16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap GenerateUnit32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon GenericSubgrid16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap GreenRightArrow16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Labor16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Labor24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Labor32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Loan16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Loan24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Loan32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon Localization16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Memo16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap MiscExpense16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap MiscExpense24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap MiscExpense32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap New16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap New32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon NotificationDeliveryMethod16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap NotificationSubscription16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap NotificationSubscription32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap OK16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap OK24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap OK32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Open16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Open32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap OutsideService16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap OutsideService24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap OutsideService32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Part16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Part24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Part32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap PartToUsed16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap PartToUsed32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Plugin16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Plugin32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Print16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Print32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Priorities16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Priorities32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon Project16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Icon PurchaseOrderReceipt16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Rates16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Rates32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap RecordHistory16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap RecordHistory32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Refresh16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Refresh32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon ReportTemplate16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap SaveExit16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap SaveExit32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap SaveNew16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap SaveNew32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap ScheduledUser16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap ScheduledUser24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap ScheduledUser32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon SecurityGroup16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Icon ServiceWorkorder16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Task16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        /// <summary>
        /// Task is the only name here with all four getters: a 16 bitmap, a 16 icon, and 24 and 32
        /// bitmaps. Each calls BlankImages with its own type and size.
        /// </summary>
        internal static System.Drawing.Icon Task16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Task24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Task32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Travel16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Travel24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Travel32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Unit16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Unit24 { get { return global::GarroNex.BlankImages.Bitmap(24); } }
        internal static System.Drawing.Bitmap Unit32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap UnitMeterReading16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Icon UnitMeterReading16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap UnitMeterReading32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Upload16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap Upload32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Icon User16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap WOItemCopy16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap WOItemCopy32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap WOItemMove16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap WOItemMove32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap Wiki16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Icon Wiki16icon { get { return global::GarroNex.BlankImages.Icon(16); } }
        internal static System.Drawing.Bitmap Wiki32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap WorkorderStatuses16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        internal static System.Drawing.Bitmap WorkorderStatuses32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
        internal static System.Drawing.Bitmap WorkorderTypes16 { get { return global::GarroNex.BlankImages.Bitmap(16); } }
        /// <summary>
        /// A new image added here keeps the pattern only if its getter passes the size its name
        /// ends with. Icons also need the "16icon" suffix and a call to BlankImages.Icon rather
        /// than Bitmap.
        /// </summary>
        internal static System.Drawing.Bitmap WorkorderTypes32 { get { return global::GarroNex.BlankImages.Bitmap(32); } }
    }
}
