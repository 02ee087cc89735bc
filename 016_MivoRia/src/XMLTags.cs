/*
 * Gathers lowercase name strings as compile-time constants, in a settings group and a
 * standards-list group, so code uses one identifier per literal.
 */
namespace MivoRia
{
    internal static class XMLTags
    {
        /// <summary>
        /// As const values they are embedded where referenced; all values here are distinct, so no
        /// two identifiers match the same name.
        /// </summary>
        public const string kStandards = "standards";
        public const string kSettings = "settings";
        public const string kDefaultState = "defaultstate";
        public const string kDefaultTopic = "defaulttopic";
        public const string kDefaultSubject = "defaultsubject";
        public const string kDefaultGrade = "defaultgrade";
    
        public const string kPromptForUpdate = "promptforupdate";
        public const string kAutoUpdate = "autoupdate";


        public const string kStandardsList = "standardslist";
        public const string kStandard = "standard";
        public const string kStateCode = "statecode";
        public const string kUpdateDate = "updatedate";
        public const string kCategory = "category";
        public const string kTitle = "title";
        public const string kSubject = "subject";
        public const string kCode = "code";
        public const string kYear = "year";
        public const string kGrade = "grade";
        public const string kTopic = "topic";
        /// <summary>
        /// The only value with an underscore; it is not simply the lowercased identifier.
        /// </summary>
        public const string kStateNum = "state_num";
        public const string kLinkable = "linkable";
        public const string kID = "id";
        public const string kName = "name";
        public const string kState = "state";
    }
}
