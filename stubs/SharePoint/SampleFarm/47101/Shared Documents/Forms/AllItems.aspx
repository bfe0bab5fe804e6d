<%-- list view page of the library --%>
