Partial Public Class Product
	Implements IProduct
	Implements Renvetro.Factory.IResourceFactory
	Implements System.ICloneable
	Implements IDisposable

#Region "Constructor"

	Public ResourceSets As Renvetro.Core.Product.ResourceSets
	Public ServiceLocator As Renvetro.ServiceLocator.ServiceLocator
	Dim _Context As Renvetro.ServiceLocator.IServiceLocator

	Dim BaseServiceLocator As Renvetro.ServiceLocator.ServiceLocators

	'Object for managing the file access
	Dim Resources As Renvetro.Resources.Resources
	'Object for managing the help system
	Dim _Help As Renvetro.Core.HelpSystem.HelpSystem
	Dim MyResourceSet As List(Of Renvetro.Resources.IResourceStore)
	Dim ResourceGroups As ResourceGroups
	''' <summary>
	''' This function returns the set of ResourceGroups and ResourceSetInstructions
	''' as defined in external xml files for Groups.xml and ResourceSetInstructions.xml
	''' These files should be located in the same assembly as the subclass object.
	''' </summary>
	''' <param name="Assembly"></param>
	''' <returns>ResourceGroups object built up from xml data</returns>
	''' <remarks></remarks>
	Public Shared Function GetResourceGroups(ByVal Assembly As Reflection.Assembly) As ResourceGroups
		Dim Groups As New ResourceGroups
		' A manifest resource is named as the assembly's simple name, a dot, then the file
		' name. ResourceSetInstructions.xml and ResourceGroups.xml must both be embedded in
		' the assembly that is passed in.
		Groups.ResourceSetInstructions = SuperGroups.Load(System.Xml.XmlReader.Create(Assembly.GetManifestResourceStream(GetResourceId(Assembly, "ResourceSetInstructions.xml"))))
		Groups.Groups = Renvetro.Core.Groups.Load(System.Xml.XmlReader.Create(Assembly.GetManifestResourceStream(GetResourceId(Assembly, "ResourceGroups.xml"))))
		Return Groups
	End Function

	Private Shared Function GetResourceId(ByVal Assembly As System.Reflection.Assembly, ByVal Urn As String) As String
		Dim Name As New Reflection.AssemblyName(Assembly.FullName)
		Return Name.Name & "." & Urn
	End Function

	''' <summary>
	''' Sets up the empty stores and service locators that the resource sets fill in. The product's
	''' own services come first, then the resource assemblies' locators, then the default types.
	''' Document contexts are pushed in front of all of them.
	''' </summary>
	Public Sub New()
		Resources = New Renvetro.Resources.Resources
		' The open document's package store is kept in its own group.
		MyResourceSet = New List(Of Renvetro.Resources.IResourceStore)
		Resources.Add(MyResourceSet)

		ServiceLocator = New Renvetro.ServiceLocator.ServiceLocator
		ServiceLocator.Add("ResourceFactory", Me)
		ServiceLocator.Add("Product", Me)
		ServiceLocator.Add("Resources", Resources)

		Dim ResourceLocators As New Renvetro.ServiceLocator.ServiceLocators
		BaseServiceLocator = New Renvetro.ServiceLocator.ServiceLocators
		BaseServiceLocator.Add(ServiceLocator)
		BaseServiceLocator.Add(ResourceLocators)
		BaseServiceLocator.Add(DefaultServices.GetServices())

		Contexts = New Stack(Of Renvetro.ServiceLocator.IServiceLocator)
		ResourceSets = New ResourceSets(Resources, ResourceLocators, GetFactory())
	End Sub

	''' <summary>
	''' The ResourceGroups are used to create the ResourceSets which provide is default settings
	''' </summary>
	''' <param name="ResourceGroups"></param>
	''' <remarks></remarks>
	Public Sub New(ByVal ResourceGroups As ResourceGroups)
		' MyClass.New runs this class's own parameterless constructor first. ResourceSets is
		' filled in after that.
		MyClass.New()

		Me.ResourceGroups = ResourceGroups

		' load the ResourceSets from ResourceGroups
		For Each SuperGroup In ResourceGroups.ResourceSetInstructions

			For Each Instruction In SuperGroup.Value
				Dim Resources As New List(Of Renvetro.Resources.IResourceStore)
				For Each GroupId In Instruction.Value

					' The stores of every group that an instruction lists are joined in the
					' order the groups are listed. A store shared by two groups is added
					' twice.
					For Each Resource In Renvetro.Core.Product.ResourceGroups.GetResourceSet(ResourceGroups.Groups(GroupId).ToArray)
						Resources.Add(Resource)
					Next

				Next

				' Each reserve is keyed by its superset key and then its instruction key.
				Me.ResourceSets.AddReserves(SuperGroup.Key, Instruction.Key, Resources)


			Next

		Next


		' The Common group is added last. It is added on its own and not through the
		' instructions.
		Me.ResourceSets.AddResources("Common", Renvetro.Core.Product.ResourceGroups.GetResourceSet(ResourceGroups.Groups("Common").ToArray))

	End Sub

#End Region

End Class
