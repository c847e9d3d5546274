namespace RENVETRO.Core.Helpers.WPF
{
    using System.Windows;

    /// <summary>
    /// Hack
    /// Set the Data to hold the Data Context
    /// Set this in your XAML.
    /// <FrameworkElement.Resources><local:BindingProxy x :Key="DataContextProxy" Data="{Binding}" /></FrameworkElement.Resources>
    /// Bind your column using the binding path from XAML that you want.
    /// <DataGrid>
    ///  <DataGrid.Columns>
    ///    <DataGridTextColumn Binding="{Binding Data.Content, Source={StaticResource DataContextProxy}}" Header="Content"/>
    ///  </DataGrid.Columns>
    /// </DataGrid>
    /// </summary>
    public sealed class BindingProxy : Freezable
    {
        /// <summary>
        /// Freezable is used because it inherits DataContext even in places outside the visual
        /// tree, such as DataGrid columns.
        /// </summary>
        protected override Freezable CreateInstanceCore()
        {
            return new BindingProxy();
        }

        public object Data
        {
            get => this.GetValue(DataProperty);
            set => this.SetValue(DataProperty, value);
        }

        public static readonly DependencyProperty DataProperty = DependencyProperty.Register(nameof(Data), typeof(object), typeof(BindingProxy));
    }
}
