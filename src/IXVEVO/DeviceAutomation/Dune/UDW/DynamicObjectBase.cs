using System.Collections.Generic;
using System.Dynamic;

namespace IXVEVO.DeviceAutomation.Dune.UDW
{
    /// <summary>
    /// Dynamic member lookup and assignment go through the public dictionary; a missing name fails
    /// binding with a runtime error.
    /// </summary>
    public class DynamicObjectBase : System.Dynamic.DynamicObject
    {
        // let's use dictionary as the internal storage
        public Dictionary<string, object> dictionary = new Dictionary<string, object>();
        public int Count
        {
            get
            {
                return dictionary.Count;
            }
        }

        public override bool TryGetMember(GetMemberBinder binder, out object result)
        {
            string name = binder.Name; // This is the name of the property    

            // if there is the property return it
            return dictionary.TryGetValue(name, out result);
        }

        public override bool TrySetMember(SetMemberBinder binder, object value)
        {
            // Assignment replaces an existing member of the same name without error.
            dictionary[binder.Name] = value;
            return true;
        }

    }
}
