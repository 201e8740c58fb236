<%@ Page Language="vb" MasterPageFile="masterpage.master" CodeFile="Company_AboutDictionaryadd.aspx.vb" Inherits="Company_AboutDictionaryadd" %>
<asp:Content ID="Content" ContentPlaceHolderID="Content" Runat="Server">

<script type="text/javascript">
<!--
var CurrentPageID = ew_PageID = "add"; // page id
var CurrentForm = Company_AboutDictionary_add = new ew_Form("Company_AboutDictionary_add");

// Client validation function
Company_AboutDictionary_add.ValidateForm = function(fobj) {
	if (fobj == null) fobj = this.Form;
	var infix = "";
	var elm, aelm;
	var rowcnt = (fobj.key_count) ? Number(fobj.key_count.value) : 1;
	for (var rowindex = 1; rowindex <= rowcnt; rowindex++) {
		if (rowcnt > 1) {
			infix = "_" + rowindex; // add prefix for grid inline
		}
		elm = fobj.elements["x" + infix + "_LanguageID"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Company_AboutDictionary.LanguageID.FldCaption) %>");
		elm = fobj.elements["x" + infix + "_Title"];
		if (elm && !ew_HasValue(elm))
			return ew_OnError(this, elm, ewLanguage.Phrase("EnterRequiredField") + " - <%= ew_JsEncode2(Company_AboutDictionary.Title.FldCaption) %>");
	}
	return true;
}

// Form_CustomValidate event
Company_AboutDictionary_add.Form_CustomValidate = 
 function(fobj) { // DO NOT CHANGE THIS LINE!
 	return true;
 }

// Use JavaScript validation or not
Company_AboutDictionary_add.ValidateRequired = true; // uses JavaScript validation
//-->

</script>
<p class="ewTitle"><%= Language.Phrase("Add") %>&nbsp;<%= Language.Phrase("TblTypeTABLE") %><%= Company_AboutDictionary.TableCaption%></p>
<p class="aspnetmaker"><a href="<%= Company_AboutDictionary.ReturnUrl %>"><%= Language.Phrase("GoBack")%></a></p>
<% Company_AboutDictionary_add.ShowPageHeader() %>
<% Company_AboutDictionary_add.ShowMessage() %>
<form name="Company_AboutDictionary_add" id="Company_AboutDictionary_add" class="ewForm" onsubmit="return Company_AboutDictionary_add.ValidateForm(this);" novalidate="novalidate">
<input type="hidden" name="t" value="Company_AboutDictionary">
<div class="ewDesktop">
<table id="tbl_Company_AboutDictionaryadd" cellspacing="0" class="ewGrid"><tr><td>
<table id="tbl_Company_AboutDictionaryadd" class="table table-bordered table-striped">
<% If Company_AboutDictionary.AboutID.Visible Then ' AboutID %>
	<tr id="r_AboutID"<%= Company_AboutDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_AboutDictionary.AboutID.FldCaption%></td>
		<td<%= Company_AboutDictionary.AboutID.CellAttributes %>><span id="el_AboutID">
<% If ew_NotEmpty(Company_AboutDictionary.AboutID.SessionValue) Then %>
<div<%= Company_AboutDictionary.AboutID.ViewAttributes%>><%= Company_AboutDictionary.AboutID.ViewValue%></div>
<input type="hidden" id="x_AboutID" name="x_AboutID" value="<%= ew_HtmlEncode(Company_AboutDictionary.AboutID.CurrentValue) %>">
<% Else %>
<select id="x_AboutID" name="x_AboutID"<%= Company_AboutDictionary.AboutID.EditAttributes %>>
<%
emptywrk = True
If ew_IsArrayList(Company_AboutDictionary.AboutID.EditValue) Then
	alwrk = Company_AboutDictionary.AboutID.EditValue
	For i As Integer = 0 To alwrk.Count - 1
		odwrk = alwrk(i)
		If ew_SameStr(odwrk(0), Company_AboutDictionary.AboutID.CurrentValue) Then
			selwrk = " selected=""selected"""
			emptywrk = False
		Else
			selwrk = ""
		End If
%>
<option value="<%= ew_HtmlEncode(odwrk(0)) %>"<%= selwrk %>>
<%= odwrk(1) %>
</option>
<%
	Next
End If
%>
</select>
<% End If %>
</span><%= Company_AboutDictionary.AboutID.CustomMsg%></td>
	</tr>
<% End If %>
<% If Company_AboutDictionary.LanguageID.Visible Then ' LanguageID %>
	<tr id="r_LanguageID"<%= Company_AboutDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_AboutDictionary.LanguageID.FldCaption%><%= Language.Phrase("FieldRequiredIndicator")%></td>
		<td<%= Company_AboutDictionary.LanguageID.CellAttributes %>><span id="el_LanguageID">
<select id="x_LanguageID" name="x_LanguageID"<%= Company_AboutDictionary.LanguageID.EditAttributes %>>
<%
emptywrk = True
If ew_IsArrayList(Company_AboutDictionary.LanguageID.EditValue) Then
	alwrk = Company_AboutDictionary.LanguageID.EditValue
	For i As Integer = 0 To alwrk.Count - 1
		odwrk = alwrk(i)
		If ew_SameStr(odwrk(0), Company_AboutDictionary.LanguageID.CurrentValue) Then
			selwrk = " selected=""selected"""
			emptywrk = False
		Else
			selwrk = ""
		End If
%>
<option value="<%= ew_HtmlEncode(odwrk(0)) %>"<%= selwrk %>>
<%= odwrk(1) %>
</option>
<%
	Next
End If
%>
</select>
</span><%= Company_AboutDictionary.LanguageID.CustomMsg%></td>
	</tr>
<% End If %>
<% If Company_AboutDictionary.Title.Visible Then ' Title %>
	<tr id="r_Title"<%= Company_AboutDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_AboutDictionary.Title.FldCaption%><%= Language.Phrase("FieldRequiredIndicator")%></td>
		<td<%= Company_AboutDictionary.Title.CellAttributes %>><span id="el_Title">
<input type="text" name="x_Title" id="x_Title" size="30" maxlength="500" value="<%= Company_AboutDictionary.Title.EditValue %>"<%= Company_AboutDictionary.Title.EditAttributes %> />
</span><%= Company_AboutDictionary.Title.CustomMsg%></td>
	</tr>
<% End If %>
<% If Company_AboutDictionary.Description.Visible Then ' Description %>
	<tr id="r_Description"<%= Company_AboutDictionary.RowAttributes %>>
		<td class="ewTableHeader"><%= Company_AboutDictionary.Description.FldCaption%></td>
		<td<%= Company_AboutDictionary.Description.CellAttributes %>><span id="el_Description">
<textarea name="x_Description" id="x_Description" cols="35" rows="4"<%= Company_AboutDictionary.Description.EditAttributes %>><%= Company_AboutDictionary.Description.EditValue %></textarea>
<script type="text/javascript">
<!--
<% If Company_AboutDictionary.Description.ReadOnly Then %>
new ew_ReadOnlyTextArea('x_Description', 35*_width_multiplier, 4*_height_multiplier);
<% Else %>
ew_CreateEditor("Company_AboutDictionary_add", "x_Description", 35, 4);
<% End If %>
-->
</script>
</span><%= Company_AboutDictionary.Description.CustomMsg%></td>
	</tr>
<% End If %>
</table>
</div>
</td></tr></table>
<p />
<input type="submit" name="btnAction" id="btnAction" value="<%= ew_BtnCaption(Language.Phrase("AddBtn")) %>" />
</form>
<% Company_AboutDictionary_add.ShowPageFooter() %>
<script type="text/javascript">
<!--
CurrentForm.Init();
//-->
</script>
</asp:Content>
