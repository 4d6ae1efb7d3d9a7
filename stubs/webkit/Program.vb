' Writes mono-webkit.dll into the folder given: the class Mono.WebKit.WebBrowser, an Engine that
' implements IWebBrowser and INavigation. Each interface member calls the Engine member of the same
' name and parameters; the members that Engine lacks, which this program does not use, do nothing.
Imports System.Reflection
Imports System.Reflection.Emit
Imports Mono.WebBrowser
Imports Mono.WebBrowser.DOM

Module Program

    Sub Main(args As String())
        Dim assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(New AssemblyName("mono-webkit"), AssemblyBuilderAccess.Save, args(0))
        Dim type = assembly.DefineDynamicModule("mono-webkit", "mono-webkit.dll").DefineType("Mono.WebKit.WebBrowser", TypeAttributes.Public, GetType(Mono.WebKit.Engine))
        type.DefineDefaultConstructor(MethodAttributes.Public)
        For Each contract In {GetType(IWebBrowser), GetType(INavigation)}
            type.AddInterfaceImplementation(contract)
            For Each member In contract.GetMethods()
                Dim parameters = member.GetParameters().Select(Function(p) p.ParameterType).ToArray()
                Dim method = type.DefineMethod(contract.Name & "." & member.Name, MethodAttributes.Private Or MethodAttributes.Virtual Or MethodAttributes.Final Or MethodAttributes.HideBySig Or MethodAttributes.NewSlot, member.ReturnType, parameters)
                Dim il = method.GetILGenerator()
                Dim target = GetType(Mono.WebKit.Engine).GetMethod(member.Name, parameters)
                If target IsNot Nothing Then
                    For index = 0 To parameters.Length
                        il.Emit(OpCodes.Ldarg, index)
                    Next
                    il.Emit(OpCodes.Call, target)
                ElseIf member.ReturnType IsNot GetType(Void) Then
                    il.Emit(OpCodes.Ldloc, il.DeclareLocal(member.ReturnType))
                End If
                il.Emit(OpCodes.Ret)
                type.DefineMethodOverride(method, member)
            Next
        Next
        type.CreateType()
        assembly.Save("mono-webkit.dll")
    End Sub
End Module
