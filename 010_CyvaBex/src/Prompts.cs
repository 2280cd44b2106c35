/*
 * Looks up display strings through a singleton indexer, trying the database first, then the
 * embedded resources, then falling back to the key plus a not-found suffix, so callers get text
 * rather than null.
 */
namespace CyvaBex 
{
	internal class Prompts
	{
		private Prompts(){}
		static private System.Resources.ResourceManager m_RM=new System.Resources.ResourceManager("CyvaBex.Properties.Resources",System.Reflection.Assembly.GetExecutingAssembly());
		static private string LoadString(string ResourceKey)
		{	
			string resVal = DbUtils.getResourceValue(ResourceKey);
			if (resVal ==null) 
			{
				resVal = m_RM.GetString(ResourceKey);
				if (resVal == null) 
				{
					// A missing key "Title" comes back as "Title not found".
					resVal = ResourceKey + " not found" ;
				}
			}
			return resVal;
		}
		static private Prompts m_instance = new Prompts();
		static public Prompts Instance{get{return m_instance;}}
		public string this[string index]
		{
			get {return LoadString(index);}
		}
		/// <summary>
		/// Host prompt numbers of the property page titles (loads page, settings page).
		/// </summary>
		public enum PromptIndices
		{
			Torsors = 88136,
			Standard = 88140
		}
	}
}
