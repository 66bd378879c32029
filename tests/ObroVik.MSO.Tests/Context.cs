using System;
using System.ComponentModel;

namespace ObroVik.MSO.Tests
{
	/// <summary>
	/// The context a type converter or editor gets for a property of an instance; services come
	/// from the instance's site, if it has one.
	/// </summary>
	internal class Context : ITypeDescriptorContext
	{
		private object instance;
		private PropertyDescriptor property;

		public Context(object instance, PropertyDescriptor property)
		{
			this.instance = instance;
			this.property = property;
		}

		public IContainer Container { get { return null; } }
		public object Instance { get { return this.instance; } }
		public PropertyDescriptor PropertyDescriptor { get { return this.property; } }
		public void OnComponentChanged() { }
		public bool OnComponentChanging() { return true; }
		public object GetService(Type serviceType)
		{
			IComponent component = this.instance as IComponent;
			return component != null && component.Site != null ? component.Site.GetService(serviceType) : null;
		}
	}
}
