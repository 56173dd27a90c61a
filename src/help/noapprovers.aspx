<%@ Page %>
<!DOCTYPE html>
<html>
<head><title>No Approvers</title></head>
<body><p>No one can approve an access request for this Password List: it has no administrators and no additional approvers.</p></body>
</html>
