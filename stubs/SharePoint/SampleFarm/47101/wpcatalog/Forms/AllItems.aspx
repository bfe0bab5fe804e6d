<%-- list view page of the gallery --%>
