/*
 * Base class for a configuration element that holds its own attributes and a list of child
 * elements, mapping between an XmlNode subtree and objects. LoadFromXml builds one child object
 * per element node through ConfigElementFactory and records the node's attributes. SaveToXml,
 * ConfigNode and XmlString write the tree back out by asking each child to write itself. Children
 * added by either LoadFromXml or Add get this collection as Parent, and their setup events are
 * re-raised by the collection so they bubble up the tree.
 */
using System.Xml;
using System.Text;
using System.Collections;
using System.Collections.Specialized;

using AltaVik.SetupFramework.Installer.SetupConfig.Interfaces;

namespace AltaVik.SetupFramework.Installer.SetupConfig.Abstracts
{
	public abstract class XmlConfigCollection :  XmlConfigElement, IEnumerable	
	{
		protected XmlDocument doc;
		protected IXmlConfigElement _parent;
		protected ArrayList  children = new ArrayList();
		protected readonly string  _TagName = "";
		protected NameValueCollection _hAttributes = new NameValueCollection();
		
		public XmlConfigCollection(string tagName)
		{
			_TagName = tagName;
		}

		#region	-------------------------	Virtual Methods ----------------------------
		
		/// <summary>
		/// The new node is appended to parentNode, and children are written into it.
		/// </summary>
		public override void SaveToXml(ref XmlNode parentNode)
		{
			//Creating a new node.
			XmlNode node = parentNode.OwnerDocument.CreateNode(XmlNodeType.Element,TagName, null);
			// The new node is passed by ref to each child so the child can append its own subtree
			// beneath it.
			parentNode.AppendChild(node);

			//adding all child nodes to the new node.
			foreach(XmlConfigElement elem in children)
			{
				elem.SaveToXml(ref node);			
			}
		}
		
		public override string XmlString
		{
			get
			{
				if(this.TagName.Length == 0)
				{
					// TagName is fixed at construction, so an empty tag means the derived class
					// passed none.
					throw new System.Exception("This object is not properly initialized !");
				}
				else
				{
					StringBuilder str = new StringBuilder();

					str.AppendFormat("<{0}",this.TagName);

					// Attribute values are escaped, so a quote or ampersand in a value
					// still yields well-formed XML.
					foreach(string key in _hAttributes.AllKeys)
					{
						if(key != null && key.Length > 0)
						{
							string val = _hAttributes[key];
							if(val == null){ val  = "";}
							// Each attribute is followed by a trailing space, so the output looks
							// like <Files a="x" >.
							str.AppendFormat(" {0}=\"{1}\" ",key,System.Security.SecurityElement.Escape(val));
						}
					}

					str.Append(">");
					
					foreach(XmlConfigElement elem in children)
					{
						str.Append(elem.XmlString);
					}
					
					str.AppendFormat("</{0}>",this.TagName);
					
					return str.ToString();
				}
			}
		}

		#endregion

		#region ------------------------- Overriden Methods. ---------------------------

		/// <summary>
		/// The node's owner document is stored so ConfigNode can create nodes later. ConfigNode
		/// therefore needs this method or the ConfigXmlDocument setter to have run first.
		/// </summary>
		public override void LoadFromXml(XmlNode node)
		{					
			//storing the docummet of the root node.
			doc = node.OwnerDocument;

			//clearing previes data . not necesary but just in case .
			children.Clear();

			foreach(XmlNode elem in node.ChildNodes)
			{
				// Text, comment and whitespace nodes are skipped. Only element nodes become
				// children, in document order.
				if(elem.NodeType == XmlNodeType.Element)
				{
					IXmlConfigElement cfg = ConfigElementFactory.CreateXmlConfigElement(elem);					
					cfg.LoadFromXml(elem);
					cfg.Parent = this;				
					cfg.OnSetupEvent += new SetupEventHandler(elem_OnSetupEvent);
					children.Add(cfg);
				}			
			}

			//adding all attributes to the attribute collection .
			foreach(XmlAttribute att in node.Attributes)
			{
				// NameValueCollection.Add appends to an existing key instead of replacing it, so
				// repeated keys collect as a comma-separated value.
				this._hAttributes.Add(att.Name,att.Value);
			}

		}

		public override XmlNode ConfigNode
		{
			get
			{
				XmlNode collection = doc.CreateNode(XmlNodeType.Element,this.TagName,null);

				foreach(XmlConfigElement elem in children)
				{
					collection.AppendChild(elem.ConfigNode);
				}
			
				return collection;
			}
		}

		public override XmlDocument ConfigXmlDocument
		{
			get
			{ 
				return doc;
			}
			set
			{
				doc = value;
			}
		}

		public override IXmlConfigElement Parent
		{
			get
			{ 
				return _parent;
			}			
			set
			{
				_parent = value;
			}
		}

		public override string TagName
		{
			get
			{ 
				return _TagName;
			}            
			// Assignments are ignored, so the tag name cannot change after construction.
			set{}

		}

        #endregion

		#region -------------------- IEnumerable Implementation ------------------------

		public System.Collections.IEnumerator GetEnumerator()
		{
			return children.GetEnumerator();
		}

		#endregion

		public int Count{get { return children.Count; }}

		public void Clear()
		{
			children.Clear();
		}

		public XmlConfigElement Add(XmlConfigElement elem)
		{
			elem.Parent = this;				
			children.Add(elem);
			// Subscribing here matches LoadFromXml, so children added in code also forward their
			// events through RaiseSetupEvent.
			elem.OnSetupEvent += new SetupEventHandler(elem_OnSetupEvent);
			return elem;
		}

		private void elem_OnSetupEvent(IXmlConfigElement sender, SetupConfigEventArgs args)
		{
			RaiseSetupEvent(sender,args);
		}
	}
}
