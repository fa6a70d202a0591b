' Writes customer records to the Customers table, one INSERT per customer, with all eighteen
' columns bound from a single parameter builder. StoreCustomer forwards to the public
' StoreSingleCustomer, while StoreCustomers repeats the same statement inline for each item. The
' column list is shared between the two paths only by copy, so any change must be made in both
' strings and in the builder.
Imports ConversionStorage.Domain
Imports System.Collections.Generic
Imports System.Data

Namespace DataAccess
Public Class CustomerProvider
    Inherits ACustomerProvider

    Public Sub New(ByVal connectionString As String)
        MyBase.New(connectionString)
    End Sub

    Public Sub StoreSingleCustomer(ByVal customer As Customer)
        ' Name is bracketed so it is taken as a column identifier. The PrintReturnLabels column
        ' receives the @PrintLabels placeholder, so the placeholder names do not always mirror the
        ' column names.
        Me.Insert(Of Integer)("INSERT INTO Customers ([Name], Address1, Address2, City, State, Zip, Phone, Fax, Email, Credit, Debit, Limit, Active, AccountType, PrintReturnLabels, ExternalID, Contact, Notes) VALUES (@Name, @Address1, @Address2, @City, @State, @Zip, @Phone, @Fax, @Email, @Credit, @Debit, @Limit, @Active, @AccountType, @PrintLabels, @ExternalID, @Contact, @Notes)", parameters(customer))

    End Sub

    Public Overrides Sub StoreCustomer(ByVal customer As Domain.Customer)
        StoreSingleCustomer(customer)
    End Sub

    Public Overrides Sub StoreCustomers(ByVal customers As IEnumerable(Of Customer))
        For Each c As Customer In customers
            Me.Insert(Of Integer)("INSERT INTO Customers ([Name], Address1, Address2, City, State, Zip, Phone, Fax, Email, Credit, Debit, Limit, Active, AccountType, PrintReturnLabels, ExternalID, Contact, Notes) VALUES (@Name, @Address1, @Address2, @City, @State, @Zip, @Phone, @Fax, @Email, @Credit, @Debit, @Limit, @Active, @AccountType, @PrintLabels, @ExternalID, @Contact, @Notes)", parameters(c))
        Next
    End Sub

    Private Function parameters(ByVal customer As Customer) As List(Of IDbDataParameter)
        Dim params As New List(Of IDbDataParameter)
        params.Add(New Parameter("@Name", customer.CustName))
        params.Add(New Parameter("@Address1", customer.CustAddress1))
        params.Add(New Parameter("@Address2", customer.CustAddress2))
        params.Add(New Parameter("@City", customer.CustCity))
        params.Add(New Parameter("@State", customer.CustState))
        params.Add(New Parameter("@Zip", customer.CustZip))
        params.Add(New Parameter("@Phone", customer.CustPhone))
        params.Add(New Parameter("@Fax", customer.CustFax))
        params.Add(New Parameter("@Email", customer.CustEmail))
        params.Add(New Parameter("@Credit", customer.CustCredit))
        params.Add(New Parameter("@Debit", customer.CustDebit))
        params.Add(New Parameter("@Limit", customer.Limit))
        params.Add(New Parameter("@Active", customer.Active))
        params.Add(New Parameter("@AccountType", customer.AcctType))
        params.Add(New Parameter("@PrintLabels", customer.CustPrintReturnLabels))
        params.Add(New Parameter("@ExternalID", customer.ExternalID))
        params.Add(New Parameter("@Contact", customer.Contact))
        params.Add(New Parameter("@Notes", customer.Notes))

        Return params
    End Function
End Class
End Namespace
