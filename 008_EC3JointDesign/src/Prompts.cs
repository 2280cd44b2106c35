using System.Resources;
using System.Data.Odbc;
using System.Reflection;

namespace EC3JointDesign
{
	/// <summary>
	/// Provides the prompts from the database or the assembly resources.
	/// </summary>
	class Prompts
	{
		// ==================================================
		// Static Members
		// ==================================================
		private static ResourceManager m_RM = new ResourceManager("EC3JointDesign.Properties.Resources", Assembly.GetExecutingAssembly());
		private static Prompts m_instance = new Prompts();

        private Prompts()
		{
		}


        private static string LoadString(string ResourceKey)
        {
            // The database value takes priority. The assembly resource is used only when the
            // database returns null.
            string sResource = DbUtils.getResourceValue(ResourceKey);
            if (sResource == null)
            {
                sResource = m_RM.GetString(ResourceKey);
                if (sResource == null)
                    sResource = ResourceKey + " not found";
            }
            return sResource;
        }

        /// <summary>
        /// Returns the reference to the Prompts class 
        /// </summary>
        public static Prompts Instance
        {
            get
            {
                return m_instance;
            }
        }

        /// <summary>
        /// Indexer for getting a prompt
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public string this[string index]
		{
			get
			{
				// Nothing is cached, so every lookup goes back to the database.
				return LoadString(index);
			}
		}
	}
}
