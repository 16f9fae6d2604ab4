namespace CydaRio
{
    // A property-changing notice that also carries the value the property is about to take.
    public class PropertyChangingEventArgs : System.ComponentModel.PropertyChangingEventArgs
    {
        public PropertyChangingEventArgs(string propertyName, object newValue) : base(propertyName)
        {
            NewValue = newValue;
        }

        public object NewValue { get; }
    }
}
